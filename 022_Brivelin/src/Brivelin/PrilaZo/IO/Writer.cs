using System;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Base class for writers, it holds the supported file types
	/// and the writer options of a writer.
	/// </summary>
	public abstract class Writer : IWriter
	{
		/// <summary>
		/// The <code>FileTypeDescriptionList</code> describes all supported file types
		/// of a writer object in a human readable form.
		/// </summary>
		private FileTypeDescriptionList _supportedFileTypes;

		/// <summary>
		/// The <code>WriterOptions</code> provides an abstracted and blank object to store
		/// further writer options into by deriving classes.
		/// </summary>
		private WriterOptions _writerOptions;

		/// <summary>
		/// Constructs a <code>Writer</code> supporting up to 
		/// 1 file type.
		/// </summary>
		public Writer() : this(1)
		{
		}

		/// <summary>
		/// Constructs a <code>Writer</code> supporting the 
		/// indicated amount of file types upfront.
		/// </summary>
		/// <param name="fileTypesCapacity">Value of or greater one</param>
		public Writer(int fileTypesCapacity)
		{
			// Capacity is only the starting size; the list itself starts empty and subclasses must
			// add at least one type.
			_supportedFileTypes = new FileTypeDescriptionList(fileTypesCapacity);
			_writerOptions      = new WriterOptions();
		}
		
		/// <summary>
		/// The name of a <code>Writer</code> object.
		/// </summary>
		public abstract String Name { get; }

		/// <summary>
		/// Delivers a list of the supported file types of 
		/// a <code>Writer</code>. An UI might use this in building
		/// a OpenFileDialog as an example.
		/// </summary>
		public FileTypeDescriptionList SupportedFileTypes
		{
			get
			{
				return _supportedFileTypes;
			}
		}

		/// <summary>
		/// Gets storage options for the <code>IWriter</code>.
		/// </summary>
		public WriterOptions WriterOptions
		{
			get
			{
				return _writerOptions;
			}
		}      

		/// <summary>
		/// Helper function that ensures the target file has the right 
		/// extension to store its contents to, or sets it accordingly to
		/// the <code>Writer's</code> default extension.
		/// </summary>
		/// <param name="path">Path to the file.</param>
		public String ValidateFileExtension(String path)
		{
			String extension = System.IO.Path.GetExtension(path);
			if(extension == null || extension == String.Empty)
				return path + _supportedFileTypes[0].DefaultExtension; // The first file type must always exist
			if(!_supportedFileTypes.IncludesExtension(extension))
				return System.IO.Path.ChangeExtension(path, _supportedFileTypes[0].DefaultExtension);
			return path;
		}
	}
}
