using System.IO;
using System.Drawing;
using System.Net;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

using Brivelin.CyMath;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using ResourceHelper = Brivelin.MeltaBex.ResourceHelper;

namespace A
{
	/// <summary>
	/// Loads bitmap images into textures.
	/// </summary>
	internal class TextureLoader :
		ITextureLoader, ILoader, ILoaderPreviewProvider
    {
		/// <summary>
		/// Holds a single description whose five extension slots are filled in the constructor, so
		/// every supported extension lives under index 0.
		/// </summary>
		private FileTypeDescriptionList fileTypes = null;

		/// <summary>
		/// Create the <see cref="TextureLoader"/>.
		/// </summary>
		public TextureLoader()
    	{
			fileTypes = new FileTypeDescriptionList(1);
			// The second argument sizes the extension array; it must match the five assignments
			// below or an index will fall outside it.
			fileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("MeltaBex.TextureLoader.BitmapFiles"), 5));
			fileTypes[0].Extensions[0] = ".bmp";
			fileTypes[0].Extensions[1] = ".jpeg";
			fileTypes[0].Extensions[2] = ".jpg";
			fileTypes[0].Extensions[3] = ".png";
			fileTypes[0].Extensions[4] = ".gif";
		}  	

		/// <summary>
		/// Gets the name of the <see cref="TextureLoader"/>.
		/// </summary>
		/// <value>The name of the <see cref="TextureLoader"/>.</value>
       	public virtual string Name
		{
			get
			{
				return "Default Bitmap Loader";
			}
		}

		/// <summary>
		/// Gets the <see cref="FileTypeDescriptionList"/> representing the 
		/// file types the <see cref="TextureLoader"/> supports.
		/// </summary>
		/// <value>The supported file types.</value>
		public virtual FileTypeDescriptionList SupportedFileTypes
		{
			get
			{
				return fileTypes;
			}
		}

		/// <summary>
		/// Create a <see cref="PreviewInfo"/> for the model.
		/// </summary>
		/// <param name="file">The file or directory path to create a 
		/// <see cref="PreviewInfo"/> for.</param>
		/// <returns>A preview info for the the model.</returns>
		public PreviewInfo CreatePreviewInfo(string file)
		{
			if(!File.Exists(file))
			{
				return null;
			}

			// Stays null only if the temporary bitmap is missing, in which case the preview
			// carries empty details and no image.
			Bitmap bmp = null;

			// Do not use SceneManager since we run this code in a seperate thread
			Bitmap tmp = new Bitmap(file);
			if(tmp!= null)
			{
				// Copying into a fresh bitmap lets the temporary one be disposed, which releases
				// its hold on the file while the copy stays usable.
				bmp = new Bitmap(tmp);
				tmp.Dispose();
			}

			string details = string.Empty;
			if(bmp != null)
			{
				// The format receives width, height and bits per pixel, in that order; a 24bpp
				// 640x480 image gives 640, 480 and 24.
				details = string.Format( 
					IOManager.
						IORegistry[CyFileType.Texture].FileDetailsFormat,
						bmp.Width,
						bmp.Height,
						Image.GetPixelFormatSize(bmp.PixelFormat));
			}
			return new PreviewInfo(
				Path.GetFileName(file),
				details,
				bmp);	
		}		
		
		/// <summary>
		/// Gets a new <see cref="Brivelin.MeltaBex.ITexture"/> loaded 
		/// from a file path.
		/// </summary>
		/// <param name="fileName">File path.</param>
		/// <returns>The new loaded <see cref="Brivelin.MeltaBex.ITexture"/> 
		/// or <c>null</c> if the given
		/// file path is invalid.
		/// </returns>
		public virtual ITexture Load(string fileName)
		{
			// Declared outside the try so the catch can close whichever stream was opened before
			// the failure.
			Stream myStream = null;

			try
			{
				// Network paths are buffered fully into memory so the bitmap reads a seekable
				// stream rather than the response stream.
				if(PathListItem.IsNetworkPath(fileName))
				{
					WebRequest request = WebRequest.Create(fileName);
					// The timeout is in milliseconds, so a request waits up to 2 seconds for a
					// response.
					request.Timeout = 2000;
					using (WebResponse response = request.GetResponse())
					using (Stream tmp = response.GetResponseStream())
					{
						myStream = new MemoryStream();
						byte[] buffer = new byte[4096];
						int bytesRead = 0;
						do 
						{
							// A read of zero bytes writes nothing and ends the loop, so an empty
							// response leaves an empty memory stream.
							bytesRead = tmp.Read(buffer, 0, 4096);
							myStream.Write(buffer, 0, bytesRead);
						} while (bytesRead > 0);
					}
					// The position is reset to the start so the bitmap decoder reads from the
					// first byte rather than the end.
					long tmpS = myStream.Seek(0, SeekOrigin.Begin);
										
				}
				else
				{
					// A missing local file returns null without raising, matching the null result
					// for any other failure.
					if (!File.Exists(fileName)) return null;		

					myStream = new FileStream(fileName, FileMode.Open,
						FileAccess.Read, FileShare.Read);
				}
	
				ITexture t = Load(myStream);
				// Closed right after loading, which relies on the texture having copied the pixels
				// out of the bitmap.
				myStream.Close();
	
				return t;

			}
			catch
			{
				if (myStream != null)
				{
					myStream.Close();
				}
				// Every failure, whether network, file or decode, collapses into a null result.
				return null;
			}		
		}
		
		/// <summary>
		/// Gets a new <see cref="Brivelin.MeltaBex.ITexture"/> loaded 
		/// from a input stream.
		/// </summary>
		/// <param name="inStream">Input-stream from which to read.</param>
		/// <returns>The new loaded <see cref="ITexture"/> or <c>null</c> if
		/// from the given <paramref name="inStream"/> not a valid 
		/// <see cref="ITexture"/> could be 
		/// constructed.</returns>
		public virtual ITexture Load(Stream inStream)
		{
			if(inStream == null)
			{
				// Only a null stream raises; unreadable image data returns null instead.
				throw new BaseArgumentNullException("inStream");
			}				

			bool success = true;
			ITexture retVal = null;

			// load the bitmap
			try
			{

				// we can't dispose the stream, since .NET says that we has to
				// hold the stream as long as we access the textures bitmap

				using (Bitmap bmp = new Bitmap(inStream))
				if(success)
				{
					// loading the texture
					retVal = SceneManager.CreateBaseTexture();
					// A null texture from the scene manager is returned as null without touching
					// the bitmap.
					if (retVal == null || !success)
					{
						return null;
					}
					success = retVal.CreateFromImage(bmp);
				}


			}
			catch
			{
				// Decode and texture-creation errors are swallowed so the caller sees only null.
				success = false;
			}
			
			if(!success)
			{
				return null;
			}
					
			//return texture
			return retVal;
		}
    }
}
