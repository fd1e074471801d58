/*
 * Builds a PreviewInfo for a file. The file is loaded as a Bitmap and also read as raw bytes,
 * where a 32-bit value at offset 2 gives the position of a title string. That title is used
 * instead of the file name when it is present.
 */
using Brivelin.PrilaZo.IO;
using System;
using System.Drawing;
using System.IO;
using System.Text;

namespace Brivelin.PrilaZo.IO
{
	public sealed class DirFile
    {
		private DirFile ()
		{}

		public static PreviewInfo CreatePreviewInfo (string dirFile)
		{
			if (!File.Exists(dirFile))
				return null;
        
			Stream readStream = null;
			Bitmap img = null;
			try {
				readStream = new FileStream(dirFile, FileMode.Open, FileAccess.Read, FileShare.Read);
				img = new Bitmap(dirFile);
				long bypass = readStream.Seek(2, SeekOrigin.Begin);
				BinaryReader binRead = new BinaryReader(readStream, Encoding.Default);
				int pos = binRead.ReadInt32();
				if (pos < binRead.BaseStream.Length) {
					var title = new StringBuilder();
					long Jumper = binRead.BaseStream.Seek(pos, SeekOrigin.Begin);
					// PeekChar (): Reads and returns with pointer stay 
					// where it was instead of how Read() and ReadChar() work
					while (binRead.PeekChar() >= 0) {
						char c = binRead.ReadChar();
						// Title reading ends at '#', at a zero char or at end of stream.
						if (c == '#' || c == 0) break;
						title.Append(c);
					}
					if (title.Length > 0)
						return new PreviewInfo(title.ToString(), "", img);
				}
				return new PreviewInfo(Path.GetFileNameWithoutExtension(dirFile), "", img);
			}
			catch (Exception e) {
				// Any failure disposes the bitmap and yields null; the stream is closed either
				// way.
				Logging.Log(null, "Bad things inside this.ReadText ", e.Message, LoggingType.ExceptionCaught);
				if (img != null)
					img.Dispose();
			}
			finally {
				if (readStream != null)
					readStream.Close();
			}
			return null;
		}
	}
}
