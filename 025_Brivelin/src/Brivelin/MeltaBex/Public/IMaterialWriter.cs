/*
 * Declares an IWriter that writes an IMaterial to a file name or to a Stream and returns a bool.
 */
using System.IO;
using Brivelin.PrilaZo.IO;

namespace Brivelin.MeltaBex.Public
{
	public interface IMaterialWriter : IWriter
	{
		bool Write(IMaterial mat, string fileName);
		bool Write(IMaterial mat, Stream inStream);
	}
}
