/*
 * Carries per-pass state through a serialization StreamingContext: a two-part file version, the
 * loader or writer in use, and a free tag. Every member is a plain get/set with no checks.
 */
using Brivelin.PrilaZo.IO;
namespace Brivelin.PrilaZo.Serialization
{
	/// <summary>
	/// Context object passed along while serializing and deserializing.
	/// </summary>
	public class SerializationContext
	{
		public SerializationContext()
		{}

		/// <summary>
		/// The constructor sets neither version part, so both read 0 until assigned.
		/// </summary>
		int	_FVH, _FVL;
		ILoader	fileLoader;
		IWriter	fileWriter;
		object	tag;

		public	int FileVersionHigh
		{
			get { return this._FVH; }
			set { this._FVH = value; }
		}

		public	int FileVersionLow
		{
			get { return this._FVL; }
			set { this._FVL = value; }
		}

		public	ILoader	CurrentLoader
		{
			get { return this.fileLoader; }
			set { this.fileLoader = value; }
		}

		public	IWriter	CurrentWriter
		{
			get { return this.fileWriter; }
			set { this.fileWriter = value; }
		}

		public	object Tag
		{
			get { return this.tag; }
			set { this.tag = value; }
		}

	}
}
