#region Using Directives

using System;
using System.IO;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

#endregion

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Manages file input and output in the Brivelin CyCore.
	/// </summary>
	public sealed class IOManager
	{
		#region Private Types

		/// <summary>
		/// IOManager internals.
		/// </summary>
		private sealed class Internals
		{
			private readonly IORegisterCollection _IORegistry;
			private readonly FileTypeCategoryList _IOCategories;

			/// <summary>
			/// Initializes a new instance of the <see cref="Internals"/> class.
			/// </summary>
			internal Internals()
			{
				this._IORegistry = new IORegisterCollection();
				this._IOCategories = new FileTypeCategoryList();
			}

			/// <summary>
			/// The available I/O registers.
			/// </summary>
			public IORegisterCollection IORegistry
			{
				get { return this._IORegistry; }
			}

			/// <summary>
			/// The available I/O categories.
			/// </summary>
			public FileTypeCategoryList IOCategories
			{
				get { return this._IOCategories; }
			}
		}

		#endregion

		#region Private Static Fields

		private static bool _IsInitialized = false;
		private static readonly Internals _Internals = new Internals();

		#endregion

		#region Constructor

		/// <summary>
		/// Private Constructor to prevent instance creation.
		/// </summary>
		private IOManager()
		{
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// The available I/O registers.
		/// </summary>
		public static IORegisterCollection IORegistry
		{
			get { return _Internals.IORegistry; }
		}

		/// <summary>
		/// The available I/O categories.
		/// </summary>
		public static FileTypeCategoryList IOCategories
		{
			get { return _Internals.IOCategories; }
		}

		/// <summary>
		/// Indicates whether <see cref="Initialize"/> has completed.
		/// </summary>
		public static bool IsInitialized
		{
			get { return _IsInitialized; }
		}

		#endregion

		#region Static Initializer Methods

		/// <summary>
		/// Static Initializer.
		/// </summary>
		public static void Initialize()
		{
			if (_Internals.IORegistry.Count > 0)
			{
				//Allready initialized...
				return;
			}

			// Setup the registers...
			foreach (CyFileType fileType in Enum.GetValues(typeof(CyFileType)))
			{
				if (fileType != CyFileType.Custom)
				{
					switch (fileType)
					{
						case CyFileType.Unknown:
							break;
						default:
							// Add the registry entry...
							_Internals.IORegistry.Add(new IORegister(fileType));
							break;
					}
				}
			}

			#region Static Registry Initializers

			// TEXT
			IORegister IO_TEXT = _Internals.IORegistry[CyFileType.Text];
			{
				// Add a Text Loader...
				int dummyRegisterIndex = IO_TEXT.Loaders.Add(new TextLoader());
				// Add a Text Writer...
				dummyRegisterIndex = IO_TEXT.Writers.Add(new TextWriter());
			}

			#endregion

			#region Static Category Initializers

			FileTypeCategory category;
			// BACKGROUNDS
			category = new FileTypeCategory(FileTypeCategoryType.Backgrounds, CyFileType.Image, -1);
			_Internals.IOCategories.Add(category);

			// NORMAL MAPS
			category = new FileTypeCategory(FileTypeCategoryType.NormalMaps, CyFileType.Image, -1);
			int dummyCategoryID = _Internals.IOCategories.Add(category);

			#endregion

			// Mark as initialized...
			_IsInitialized = true;
		}

		/// <summary>
		/// IOManagers needs to be updated if FileTypes have been added and/or removed from <see cref="FileTypeDescriptionList"/>.
		/// </summary>
		public static void UpdateSupportedFileTypes()
		{
			foreach (IORegister ioRegister in _Internals.IORegistry)
			{
				ioRegister.UpdateSupportedFileTypes();
			}
		}

		/// <summary>
		/// Gets the type of a file.
		/// </summary>
		/// <param name="fileName">The path to the file</param>
		/// <returns>Returns the CyFileType</returns>
		public static CyFileType GetTypeOfFile(string fileName)
		{
			if (fileName == null || fileName == string.Empty)
			{
				return CyFileType.Unknown;
			}
			
			// get file extension
			string extension = System.IO.Path.GetExtension(fileName);
			if (extension == null || extension ==  string.Empty)
			{
				return CyFileType.Unknown;
			}

			// Unique Enum Values get incremented by 1 for each entry found...
			int maximumUniqueEnumerationValue = Enum.GetValues(typeof (CyFileType)).Length - 3;
			// Custom Enum Value returned if CyFileType Enum Count exceeded...
			int customUniqueEnumerationValue = 0;

			#region Test Extension...

			// Match extensions...
			foreach (IORegister io in _Internals.IORegistry)
			{
				foreach (FileTypeDescription fileTypeDesc in io.LoadableFileTypes)
				{
					if (fileTypeDesc.IncludesExtension(extension))
					{
						if (customUniqueEnumerationValue >= maximumUniqueEnumerationValue)
						{
							return (CyFileType)CyFileType.Custom;
						}
						return (CyFileType)customUniqueEnumerationValue;
					}
				}

				foreach (FileTypeDescription fileTypeDesc in io.WritableFileTypes)
				{
					if (fileTypeDesc.IncludesExtension(extension))
					{
						if (customUniqueEnumerationValue >= maximumUniqueEnumerationValue)
						{
							return (CyFileType)CyFileType.Custom;
						}
						return (CyFileType)customUniqueEnumerationValue;
					}
				}

				customUniqueEnumerationValue++;
			}

			#endregion

			// Unknown File Type...
			return CyFileType.Unknown;
		}

		#endregion

		#region Public Static Methods

		/// <summary>
		/// Finds the first loader supporting the extension of the file.
		/// </summary>
		/// <param name="fileName">The path to the file.</param>
		/// <returns>Returns an instance of <see cref="ILoader"/> matching the specified FileFilter.</returns>
		public static ILoader FindLoaderByExtension(string fileName)
		{
			ILoader loader = null;

			foreach (IORegister ior in _Internals.IORegistry)
			{
				loader = ior.FindLoaderByExtension(fileName);
				if (loader != null)
				{
					break;
				}
			}

			return loader;
		}

		/// <summary>
		/// Finds the first loader matching the FileFilter.
		/// </summary>
		/// <param name="filter">The <see cref="IFileTypeDescription"/> to search for.</param>
		/// <returns>Returns an instance of <see cref="ILoader"/> matching the specified FileFilter.</returns>
		public static ILoader FindLoaderByFilter(IFileTypeDescription filter)
		{
			ILoader loader = null;

			foreach (IORegister ior in _Internals.IORegistry)
			{
				loader = ior.FindLoaderByFilter(filter);
				if (loader != null)
				{
					break;
				}
			}

			return loader;
		}

		/// <summary>
		/// Finds the first loader matching the FileFilters listed in the specified <see cref="IFileTypeDescriptionList"/>.
		/// </summary>
		/// <param name="filterList">The <see cref="IFileTypeDescriptionList"/> containing the <see cref="IFileTypeDescription">FileFilters</see> to search for.</param>
		/// <returns>Returns an instance of <see cref="ILoader"/> matching the specified FileFilters.</returns>
		public static ILoader FindLoaderByFilter(IFileTypeDescriptionList filterList)
		{
			ILoader loader = null;

			foreach (IORegister ior in _Internals.IORegistry)
			{
				loader = ior.FindLoaderByFilter(filterList);
				if (loader != null)
				{
					break;
				}
			}

			return loader;
		}

		/// <summary>
		/// Finds the first <see cref="IORegister"/> supporting the extension of the file.
		/// </summary>
		/// <param name="fileName">The path to the file.</param>
		/// <returns>Returns an instance of <see cref="IORegister"/> matching the specified FileFilter.</returns>
		public static IORegister FindRegisterByExtension(string fileName)
		{
			if (fileName == null || fileName == string.Empty)
			{
				return null;
			}

			// get file extension
			string extension = System.IO.Path.GetExtension(fileName);
			if (extension == null || extension == string.Empty)
			{
				return null;
			}

			// Match extensions...
			foreach (IORegister io in _Internals.IORegistry)
			{
				foreach (FileTypeDescription fileTypeDesc in io.LoadableFileTypes)
				{
					if (fileTypeDesc.IncludesExtension(extension))
					{
						return io;
					}
				}
				
				foreach (FileTypeDescription fileTypeDesc in io.WritableFileTypes)
				{
					if (fileTypeDesc.IncludesExtension(extension))
					{
						return io;
					}
				}
			}

			return null;
		}

		/// <summary>
		/// Loads MRU paths from config.
		/// </summary>
		public static void LoadMRUPaths(CyConfigCategory category)
		{
			if (category == null)
			{
				return;
			}

			int customID = 0;
			foreach (IORegister io in IORegistry)
			{
				int fileTypeID = (int)io.FileType;
				if (io.FileType == CyFileType.Custom)
				{
					fileTypeID = customID;
				}

				CyConfigOption option = category.Options[string.Format("FileType{0}", fileTypeID)];
				if (option != null)
				{
					if (option.Value != null)
					{
						io.DefaultPaths.LastUsedPath = (string)option.Value;
					}
				}

				customID++;
			}
		}

		/// <summary>
		/// Writes MRU paths to config.
		/// </summary>
		public static void WriteMRUPaths(CyConfigCategory category)
		{
			if(category == null)
			{
				return;
			}

			int customID = 0;
			foreach (IORegister io in IORegistry)
			{
				int fileTypeID = (int)io.FileType;
				if (io.FileType == CyFileType.Custom)
				{
					fileTypeID = customID;
				}

				CyConfigOption option = category.Options[string.Format("FileType{0}", fileTypeID), true];
				if (option != null)
				{
					if (!string.IsNullOrEmpty(io.DefaultPaths.LastUsedPath))
					{
						option.Value = io.DefaultPaths.LastUsedPath;
					}
				}

				customID++;
			}
		}

		/// <summary>
		/// Validates the signatures of all the registered loaders against the supplied signature.
		/// </summary>
		public static bool IsRegisteredSignature(FourCC headerSignature)
		{
			if (headerSignature == null)
			{
				return false;
			}
			// Test all know Cyg File Signatures...
			else if (headerSignature == BrivelinChunkIDs.CYG_CHUNK_ID_FILEHEAD
					 || headerSignature == BrivelinChunkIDs.CYG_CHUNK_ID_CYP_FILEHEAD
					 || headerSignature == BrivelinChunkIDs.CYG_CHUNK_ID_MAT_FILEHEAD
					 || headerSignature == BrivelinChunkIDs.CYG_CHUNK_ID_CYS_FILEHEAD
					 || headerSignature == BrivelinChunkIDs.CYG_CHUNK_ID_PATH_FILEHEAD)
			{
				return true;
			}

			foreach (IORegister io in IORegistry)
			{
				foreach (ILoader ioLoader in io.Loaders)
				{
					IBrivelinLoader cygLoader = ioLoader as IBrivelinLoader;
					if (cygLoader != null)
					{
						if (cygLoader.Signature == headerSignature)
						{
							return true;
						}
					}
				}
			}

			return false;
		}

		#endregion
	}
}
