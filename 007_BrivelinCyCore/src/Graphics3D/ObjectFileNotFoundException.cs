using System;
using System.Text;

using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Graphics3D
{
	#region ObjectFileNotFoundException

	/// <summary>
	/// An exception that is thrown if the geometry file of a mesh object could not be found or
	/// read, as <see cref="Brivelin.CyCore.Graphics2D.SymbolFileNotFoundException"/> for symbols.
	/// </summary>
	public class ObjectFileNotFoundException : BaseUserException
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="ObjectFileNotFoundException"/> class.
		/// </summary>
		/// <param name="message">The resource key of the message that explains the error.</param>
		/// <param name="fileName">The name of the file that could not be found.</param>
		public ObjectFileNotFoundException(string message, string fileName)
			: base(ResourceHelper.GetString(message), fileName)
		{
			this.fileName = fileName;
			Logging.Log(null, Message, LoggingType.Warning);
		}

		/// <summary>
		/// The file name is added after the base text so logs show which file was missing.
		/// </summary>
		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.AppendFormat("file = {0}{1}", FileName, Environment.NewLine);
			return sb.ToString();
		}

		/// <summary>
		/// Gets the name of the file that could not be located.
		/// </summary>
		public string FileName { get { return fileName; } }

		private readonly string fileName;
	}
	#endregion ObjectFileNotFoundException
}
