using System;
using System.Drawing;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Holds a name, a description and an image that visualizes some content
	/// as a preview.
	/// </summary>
	public class PreviewInfo : IDisposable
	{
		/// <summary>
		/// The name of the preview
		/// </summary>
		private String _name;
		/// <summary>
		/// The description of the preview
		/// </summary>
		private String _description;
		/// <summary>
		/// The image containing the visulization of the actual content
		/// </summary>
		private readonly Image _image;

		/// <summary>
		/// PreviewInfo owns the image passed in, so disposing it disposes that Image for everyone
		/// using it.
		/// </summary>
		private bool _disposed;

		/// <summary>
		/// Constructor for the <code>PreviewInfo</code> class.
		/// </summary>
		/// <param name="name">The name of the preview</param>
		/// <param name="description">The description of the preview</param>
		/// <param name="image">The image visualizing the content</param>
		public PreviewInfo(String name, String description, Image image)
		{
			_name        = name;
			_description = description;
			_image       = image;
		}

		/// <summary>
		/// Releases all managed and unmanaged resources.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
		}

		/// <summary>
		/// Releases the managed and unmanaged resources used by the <see cref="PreviewInfo"/> and
		/// releases the managed resources.
		/// </summary>
		/// <param name="disposing">True to release the image as well</param>
		void Dispose(bool disposing)
		{
			if(!_disposed)
			{
				if(disposing)
				{
					if(_image != null)
					{
						_image.Dispose();
					}
				}
			}
			// The flag is set outside the check, so calling Dispose again does nothing.
			_disposed = true;
		}

		/// <summary>
		/// Gets and Sets the name of the preview.
		/// </summary>
		public String Name
		{
			get
			{
				return _name;
			}
			set
			{
				_name = value;
			}
		}

		/// <summary>
		/// Gets and Sets the description of the preview.
		/// </summary>
		public String Description
		{
			get
			{
				return _description;
			}
			set
			{
				_description = value;
			}
		}
		
		/// <summary>
		/// Gets the image, which is a visualization of the content.
		/// </summary>
		public Image Image
		{
			get
			{
				return _image;
			}
		}
	}
}
