using System;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using ResourceHelper = Brivelin.MeltaBex.ResourceHelper;

namespace A
{
	/// <summary>
	/// Base class for writing textures.
	/// </summary>
	internal class TextureWriter : 
		ITextureWriter, IWriter
		
    {
		/// <summary>
		/// Never assigned in the shown code, so the explicit WriterOptions property returns null.
		/// </summary>
		private WriterOptions writerOptions = null;
		private FileTypeDescriptionList fileTypes;

		/// <summary>
		/// Create the <see cref="TextureWriter"/>.
		/// </summary>
		public TextureWriter()
		{
			// One description per output format, so the index used below must match the order of
			// the Add calls.
			fileTypes = new FileTypeDescriptionList(4);
			fileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("MeltaBex.TextureWriter.BmpFiles"), 1));
			fileTypes[0].Extensions[0] = ".bmp";
			// The JPEG entry holds two extension slots, one for ".jpeg" and one for ".jpg".
			fileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("MeltaBex.TextureWriter.JpegFiles"), 2));
			fileTypes[1].Extensions[0] = ".jpeg";
			fileTypes[1].Extensions[1] = ".jpg";
			fileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("MeltaBex.TextureWriter.PngFiles"), 1));
			fileTypes[2].Extensions[0] = ".png";
			fileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("MeltaBex.TextureWriter.GifFiles"), 1));
			fileTypes[3].Extensions[0] = ".gif";
		}

       	/// <summary>
		/// Get the name of the writer.
		/// </summary>
		public virtual string Name
		{
			get
			{
				return "Default Texture-Writer";
			}
		}

		WriterOptions IWriter.WriterOptions
		{
			get
			{
				return writerOptions;
			}
		}

		/// <summary>
		/// Gets the <see cref="FileTypeDescriptionList"/> representing the 
		/// canvas file types the <see cref="TextureWriter"/> supports. 
		/// </summary>
		/// <value>
		/// The supported file types.
		/// </value>
		public virtual FileTypeDescriptionList SupportedFileTypes
		{
			get
			{
				return fileTypes;
			}
		}

		/// <summary>
		/// Writes a <see cref="Brivelin.MeltaBex.ITexture"/> as a 
		/// file to disk.
		/// </summary>
		/// <param name="tex">
		/// The <see cref="Brivelin.MeltaBex.ITexture"/> to write.
		/// </param>
		/// <param name="fileName">File path.</param>
		/// <returns><c>true</c>, if writing of the file was sucessful,
		/// <c>false otherwise.</c>
		/// </returns>
		public virtual bool Write(ITexture tex, string fileName)
		{
			if(tex == null)
			{
				throw new BaseArgumentNullException("tex");
			}

			// if no filename was given return false
			if ((fileName == null)||(fileName == string.Empty)) return false;

			// get the extension
			string extName;
			// Lowercasing before taking the extension lets "IMG.PNG" map to ".png" in the stream
			// overload's comparison.
			extName = Path.GetExtension(fileName.ToLower());

			// if no extension was retrieved return false
			if ((extName == null)||(extName == string.Empty)) return false;


			// We need a file-stream to write the file
			Stream myStream = null;

			// Try to get the file stream
			try
			{
				// FileMode.Create truncates an existing file, so a failed write can leave an empty
				// or partial file behind.
				myStream = new FileStream(fileName, FileMode.Create);
				bool something = Write(tex, myStream, extName);
				myStream.Close();
				return something;
			}
			catch
			{
				if (myStream != null)
				{
					myStream.Close();
				}
				// Any I/O or encoding error is reported as false rather than thrown.
				return false;
			}		
		}
		
		/// <summary>
		/// Writes the a <see cref="Brivelin.MeltaBex.ITexture"/> to stream.
		/// </summary>
		/// <param name="tex">
		/// The <see cref="Brivelin.MeltaBex.ITexture"/> to write.
		/// </param>
		/// <param name="inStream">Output-stream to which to write.</param>
		/// <param name="ext">The extension of the given 
		/// <paramref name="inStream"/>, beginning with a dot.</param>
		/// <returns><c>true</c>, if writing of the stream was sucessful,
		/// <c>false otherwise.</c>
		/// </returns>
		public virtual bool Write(ITexture tex, Stream inStream,
			string ext)
		{
			if(inStream == null)
			{
				throw new BaseArgumentNullException("inStream");
			}

			bool retVal = true;

			// save the texture canvas bitmap to the stream
			try
			{
				// create a index bitmap and safe it
				using (Bitmap tBmp = tex.CreateBitmap())
				{
					// A null bitmap from the texture counts as a failed write with nothing written to
					// the stream.
					if (tBmp == null)
					{
						retVal = false;
					}
					else
					{
						// The comparisons are exact and case-sensitive, so callers of this overload
						// must pass a lowercased extension with its dot.
						if (ext == ".bmp")
						{
							tBmp.Save(inStream, ImageFormat.Bmp);
						}
						else if (ext == ".jpg" || ext == ".jpeg")
						{
							tBmp.Save(inStream, ImageFormat.Jpeg);
						}
						else if (ext == ".png")
						{
							tBmp.Save(inStream, ImageFormat.Png);
						}
						else if (ext == ".gif")
						{
							tBmp.Save(inStream, ImageFormat.Gif);
						}
						else
						{
							// An unknown extension writes nothing and reports failure, but the bitmap
							// is still disposed by the using.
							retVal = false;
						}
					}
				}

			}
			catch
			{
				// Exceptions from bitmap creation or saving turn into a false result; the using has
				// already disposed any created bitmap.
				retVal = false;
			}

			if (!retVal) return false;

			// return result
			return true;
		}

	}
}
