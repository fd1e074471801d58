using System;
using System.Text;
using System.Collections.Generic;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// <see cref="IORegister"/> describes all input and output methods available for a certain filetype.
	/// </summary>
	public class IORegister
	{
		#region Private Fields

		private readonly CyFileType _FileType;
		private readonly string _FileTypeString;

		private readonly PathList _DefaultPaths;

		private readonly FileTypeDescriptionList _LoadableFileTypes;
		private readonly FileTypeDescriptionList _WritableFileTypes;

		private readonly LoaderList _Loaders;
		private readonly WriterList _Writers;

		private string _FileDetailsFormat;
		private string _UnknownFormat;

		#endregion

		#region Constructors...

		/// <summary>
		/// Initializes a new instance of the <see cref="IORegister"/> class.
		/// </summary>
		/// <param name="fileType"></param>
		public IORegister(CyFileType fileType)
		{
			this._FileType = fileType;
			this._FileTypeString = ResourceHelper.GetString(string.Format("Format_FileType_{0}_Name", fileType));

			this._DefaultPaths = new PathList();

			this._LoadableFileTypes = new FileTypeDescriptionList();
			this._WritableFileTypes = new FileTypeDescriptionList();

			this._Loaders = new LoaderList();
			this._Writers = new WriterList();

			this._FileDetailsFormat = ResourceHelper.GetString(string.Format("Format_FileType_{0}_Details", fileType));
			this._UnknownFormat = ResourceHelper.GetString(string.Format(@"Format_FileType_{0}_Unknown", fileType));
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="IORegister"/> class.
		/// </summary>
		/// <param name="localizedFileTypeName"></param>
		public IORegister(string localizedFileTypeName)
		{
			this._FileType = CyFileType.Custom;
			this._FileTypeString = localizedFileTypeName;

			this._DefaultPaths = new PathList();

			this._LoadableFileTypes = new FileTypeDescriptionList();
			this._WritableFileTypes = new FileTypeDescriptionList();

			this._Loaders = new LoaderList();
			this._Writers = new WriterList();

			this._FileDetailsFormat = ResourceHelper.GetString("Format_FileType_Custom_Details");

			this._UnknownFormat = ResourceHelper.GetString("Format_FileType_Custom_Unknown");
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// CyFileType
		/// </summary>
		public CyFileType FileType
		{
			get { return this._FileType; }
		}

		/// <summary>
		/// Localized filetype name. If <see cref="CyFileType"/> != Custom value of this property
		/// is equivalent to <see cref="CyFileTypeName"/>.
		/// </summary>
		public string LocalizedFileTypeName
		{
			get { return this._FileTypeString; }
		}

		/// <summary>
		/// List of default paths for loading and writing single and multiple files.
		/// </summary>
		public PathList DefaultPaths
		{
			get { return this._DefaultPaths; }
		}

		/// <summary>
		/// List of all known loadable file types.
		/// </summary>
		public FileTypeDescriptionList LoadableFileTypes
		{
			get { return this._LoadableFileTypes; }
		}

		/// <summary>
		/// List of all known writable file types.
		/// </summary>
		public FileTypeDescriptionList WritableFileTypes
		{
			get { return this._WritableFileTypes; }
		}

		/// <summary>
		/// List of available <see cref="Loader"/>s for this file type.
		/// </summary>
		public LoaderList Loaders
		{
			get {return this._Loaders;}
		}

		/// <summary>
		/// List of available <see cref="Writer"/>s for this file type.
		/// </summary>
		public WriterList Writers
		{
			get { return this._Writers; }
		}

		/// <summary>
		/// Format string for details in Preview controls. If <see cref="CyFileType"/> != Custom all
		/// instances of {0} will be replaced by <see cref="KnownFileType.FileExtension"/>. If
		/// <see cref="CyFileType"/> = Custom instances of {0} will be replaced with the supplied custom
		/// file type extension.
		/// </summary>
		public string FileDetailsFormat
		{
			get { return this._FileDetailsFormat; }
			set { this._FileDetailsFormat = value; }
		}

		/// <summary>
		/// Same as <see cref="FileDetailsFormat"/>, but for files unknown to the IOManager and Preview Controls.
		/// </summary>
		public string UnknownFormat
		{
			get { return this._UnknownFormat; }
			set { this._UnknownFormat = value; }
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// IOManagers needs to be updated if FileTypes have been added and/or removed from FileTypeDescriptionList.
		/// </summary>
		public void UpdateSupportedFileTypes()
		{
			//Update Loadable FileTypes...
			if ((this._Loaders != null) && (this._LoadableFileTypes != null))
			{
				if (this._LoadableFileTypes.Count > 0)
				{
					this._LoadableFileTypes.Clear();
				}
				foreach (ILoader loader in this._Loaders)
				{
					foreach (IFileTypeDescription filter in loader.SupportedFileTypes)
					{
						this._LoadableFileTypes.Add(filter);
					}
				}
			}

			//Update Writable FileTypes...
			if ((this._Writers != null) && (this._WritableFileTypes != null))
			{
				if (this._WritableFileTypes.Count > 0)
				{
					this._WritableFileTypes.Clear();
				}
				foreach (IWriter writer in this._Writers)
				{
					foreach (IFileTypeDescription filter in writer.SupportedFileTypes)
					{
						this._WritableFileTypes.Add(filter);
					}
				}
			}
		}

		/// <summary>
		/// Finds the first loader supporting the extension of the file.
		/// </summary>
		/// <param name="fileName">The path to the file.</param>
		/// <returns>Returns an instance of <see cref="ILoader"/> matching the specified FileFilter.</returns>
		public ILoader FindLoaderByExtension(string fileName)
		{
			if (fileName == null || fileName.Length == 0)
			{
				// No filename specified...
				return null;
			}
			
			string extension = GetFileExt(fileName);
			if(extension == null || extension == string.Empty)
			{
				// No extension found in file name...
				return null;
			}

			foreach (ILoader loader in this._Loaders)
			{
				if (loader != null)
				{
					if (loader.SupportedFileTypes.IncludesExtension(extension))
					{
						return loader;
					}
				}
			}

			// No matching loader found...
			return null;
		}

		/// <summary>
		/// Finds the first loader matching the FileFilter.
		/// </summary>
		/// <param name="filter">The <see cref="IFileTypeDescription"/> to search for.</param>
		/// <returns>Returns an instance of <see cref="ILoader"/> matching the specified FileFilter.</returns>
		public ILoader FindLoaderByFilter(IFileTypeDescription filter)
		{
			if (filter == null)
			{
				return null;
			}

			foreach (ILoader loader in this._Loaders)
			{
				if (loader != null)
				{
					if (loader.SupportedFileTypes.Contains(filter))
					{
						return loader;
					}
				}
			}

			// No matching loader found...
			return null;
		}

		/// <summary>
		/// Finds the first loader matching the FileFilters listed in the specified <see cref="IFileTypeDescriptionList"/>.
		/// </summary>
		/// <param name="filterList">The <see cref="IFileTypeDescriptionList"/> containing the <see cref="IFileTypeDescription">FileFilters</see> to search for.</param>
		/// <returns>Returns an instance of <see cref="ILoader"/> matching the specified FileFilters.</returns>
		public ILoader FindLoaderByFilter(IFileTypeDescriptionList filterList)
		{
			if (filterList == null)
			{
				return null;
			}

			foreach (ILoader loader in this._Loaders)
			{
				if (loader != null)
				{
					foreach (IFileTypeDescription filter in filterList)
					{
						if (loader.SupportedFileTypes.Contains(filter))
						{
							return loader;
						}
					}
				}
			}

			// No matching loader found...
			return null;
		}

		/// <summary>
		/// Finds the first writer supporting the extension of the file.
		/// </summary>
		/// <param name="fileName">The path to the file.</param>
		/// <returns>Returns an instance of <see cref="IWriter"/> matching the specified FileFilter.</returns>
		public IWriter FindWriterByExtension(string fileName)
		{
			if (fileName == null || fileName.Length == 0)
			{
				// No filename specified...
				return null;
			}

			string extension = GetFileExt(fileName);
			if (extension == null || extension == string.Empty)
			{
				// No extension found in file name...
				return null;
			}

			foreach (IWriter writer in this._Writers)
			{
				if (writer != null)
				{
					if (writer.SupportedFileTypes.IncludesExtension(extension))
					{
						return writer;
					}
				}
			}

			// No matching writer found...
			return null;
		}

		/// <summary>
		/// Tests a file name for a loadable format.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		public bool IsSupportedFileType(string fileName)
		{
			try
			{
				if (this.FindLoaderByExtension(fileName) != null)
				{
					return true;
				}
			}
			catch (Exception e)
			{
				Logging.Log(this, "Testing registered file types failed", e,
					LoggingType.ExceptionCaught);
				return false;
			}

			return false;
		}

		#endregion

		#region Private Utilities

		/// <summary>
		/// Get file extension from a file path.
		/// </summary>
		private static string GetFileExt(string fileName)
		{
			if (PathListItem.IsNetworkPath(fileName))
			{
				int dotPosition = fileName.LastIndexOf('.');
				if (dotPosition >= 0)
				{
					return fileName.Substring(dotPosition, fileName.Length - dotPosition);
				}
				else
				{
					return null;
				}
			}
			else
			{
				return System.IO.Path.GetExtension(fileName);
			}
		}
		#endregion
	}
}
