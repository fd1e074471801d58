namespace Brivelin.PrilaZo.IO
{
    /// <summary>
	/// Used for type-safe event-handling for texture resource identification.
	/// </summary>
    public class ImageDataEventArgs : System.EventArgs
    {
		#region Members

		/// <summary>
		/// Optional sender information.
		/// </summary>
		private string filePath;

		/// <summary>
		/// The image data container.
		/// </summary>
		private ImageData imageData;

		#endregion Members
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="filePath">Optional sender information.</param>
		/// <param name="imageData">
		/// The image data container.
		/// </param>
		public ImageDataEventArgs(string filePath, ImageData imageData)
		{
			this.filePath = filePath;
			this.imageData = imageData;

			return;
		}

		#endregion Constructors
		#region Properties

		/// <summary>
		/// Optional sender information.
		/// </summary>
		public string FilePath
		{
			set { this.filePath = value; }
			get { return this.filePath; }
		}

		/// <summary>
		/// The image data container.
		/// </summary>
		public ImageData ImageData
		{
			set { this.imageData = value; }
			get { return this.imageData; }
		}

		#endregion
    }
}
