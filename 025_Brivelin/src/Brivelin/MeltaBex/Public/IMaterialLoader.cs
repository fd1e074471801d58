/*
 * Declares a loader, extending IBrivelinLoader, that reads an IMaterial from a file name or from a
 * Stream.
 */
using System.IO;
using Brivelin.PrilaZo.IO;

namespace Brivelin.MeltaBex.Public
{
	public interface IMaterialLoader : IBrivelinLoader
	{
		IMaterial Load(string fileName);
		IMaterial Load(Stream inStream);
	}
}
