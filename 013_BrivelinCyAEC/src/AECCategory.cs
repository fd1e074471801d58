/*
 * Describes one file-type category for the catalog: a category kind, a display name, the file type
 * it maps to and a list of default paths, all exposed through the IFileTypeCategory members. The
 * enum constructor looks the display name up in resources, while the string constructor takes the
 * name as given and marks the category Custom.
 */
using System;

using Brivelin.CyCatalog;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyAEC
{
	public class AECCategory : IFileTypeCategory
	{
		private readonly AECCategoryType categoryType;

		/// <summary>
		/// Starts at -1 in both constructors. Apart from Flags, it is the only value callers can
		/// change after construction.
		/// </summary>
		private int customCategoryID;

		private readonly string localizedCategoryName;

		private readonly CyFileType fileType;

		private readonly int customFileTypeID;

		private readonly PathList defaultPaths;

		private FileTypeCategoryFlags flags;

		public AECCategory( AECCategoryType categoryType, CyFileType fileType, int customFileTypeID )
		{
			this.categoryType = categoryType;
			this.customCategoryID = -1;
			// The resource key is built from the enum name, so categoryType Custom reads the key
			// "AECCategories.Custom".
			this.localizedCategoryName = ResourceHelper.GetString( string.Format( "AECCategories.{0}", categoryType ) );
			this.fileType = fileType;
			this.customFileTypeID = customFileTypeID;

			this.defaultPaths = new PathList();
			this.flags = 0;
		}

		public AECCategory( string localizedSubCategoryName, CyFileType fileType, int customFileTypeID )
		{
			this.categoryType = AECCategoryType.Custom;
			this.customCategoryID = -1;
			this.localizedCategoryName = localizedSubCategoryName;
			this.fileType = fileType;
			this.customFileTypeID = customFileTypeID;

			this.defaultPaths = new PathList();
		}

		#region IFileTypeCategory Members

		public object CategoryID
		{
			get { return this.categoryType; }
		}

		public int CustomCategoryID
		{
			get { return this.customCategoryID; }
			set { this.customCategoryID = value; }
		}

		public CyFileType FileType
		{
			get { return this.fileType; }
		}

		public int CustomFileTypeID
		{
			get { return this.customFileTypeID; }
		}

		public string LocalizedCategoryName
		{
			get { return this.localizedCategoryName; }
		}

		public PathList DefaultPaths
		{
			get { return this.defaultPaths; }
		}

		public FileTypeCategoryFlags Flags
		{
			get { return this.flags; }
			set { this.flags = value; }
		}

		/// <summary>
		/// Custom file types are looked up in the I/O registry by customFileTypeID. Every other
		/// type is looked up by its CyFileType value, so customFileTypeID plays no part for them.
		/// </summary>
		public IORegister IORegister
		{
			get
			{
				if ( this.fileType == CyFileType.Custom )
				{
					return IOManager.IORegistry[this.customFileTypeID];
				}

				return IOManager.IORegistry[this.fileType];
			}
		}

		#endregion

		public AECCategoryType CategoryType
		{
			get { return this.categoryType; }
		}
	}
}
