using System;

namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// Container class for provide information about a file type category.
    /// </summary>
    public class FileTypeCategory : IFileTypeCategory
    {
        #region Members

        /// <summary>
        /// General category of this element (predefined system category).
        /// </summary>
        private readonly FileTypeCategoryType categoryType;

        /// <summary>
        /// Optional registered custom category id.
        /// </summary>
        private int customCategoryId;

        /// <summary>
        /// Localized category name.
        /// </summary>
        private readonly string localizedCategoryName;

        /// <summary>
        /// File type assigned to this category.
        /// </summary>
        private readonly CyFileType fileType;

        /// <summary>
        /// Optional local file type id.
        /// </summary>
        private readonly int customFileTypeId;

        /// <summary>
        /// File type specific default paths.
        /// Derived from the Path chunks (CHIT_PATH_FILEHEAD) 
        /// inside a CYP file.
        /// </summary>
        private readonly PathList defaultPaths;

        /// <summary>
        /// An optional type specific combination of flags.
        /// </summary>
        private FileTypeCategoryFlags flags;

        #endregion // Members

        #region Constructors

        /// <summary>
        /// Initializes a new instance using a predefined category type.
        /// </summary>
        /// <param name="categoryType">The system category type.</param>
        /// <param name="fileType">The CyFileType.</param>
        /// <param name="customFileTypeID">Optional custom file type id.</param>
        public FileTypeCategory(FileTypeCategoryType categoryType, 
                                CyFileType fileType, int customFileTypeID)
        {
            this.categoryType = categoryType;
            this.customCategoryId = -1;
            this.localizedCategoryName = ResourceHelper.GetString(
                string.Format(Strings.strFileCategoryFormat, categoryType));
            this.fileType = fileType;
            this.customFileTypeId = customFileTypeID;

            this.defaultPaths = new PathList();
            this.flags = FileTypeCategoryFlags.None;
        }

        /// <summary>
        /// Initializes a new instance using a user or version defined category.
        /// </summary>
        /// <param name="localizedCategoryName">Localized category name.</param>
        /// <param name="fileType">The CyFileType.</param>
        /// <param name="customFileTypeID">Optional custom file type id.</param>
        public FileTypeCategory(string localizedCategoryName, 
                                CyFileType fileType, int customFileTypeID)
        {
            this.categoryType = FileTypeCategoryType.Custom;
            this.customCategoryId = -1;
            this.localizedCategoryName = localizedCategoryName;
            this.fileType = fileType;
            this.customFileTypeId = customFileTypeID;

            this.defaultPaths = new PathList();
        }

        #endregion // Constructors

        #region Properties

        /// <summary>
        /// Static defined default category.
        /// </summary>
        public static IFileTypeCategory Unspecified = 
            new FileTypeCategory(Strings.strUnspecified, CyFileType.Object, -1);

        /// <summary>
        /// Identifies the category by a uniqe ID.
        /// </summary>
        public object CategoryID
        {
            get { return this.categoryType; }
        }

        /// <summary>
        /// Optional registered custom category id.
        /// </summary>
        public int CustomCategoryID
        {
            get { return this.customCategoryId; }
            set { this.customCategoryId = value; }
        }


        /// <summary>
        /// The CyFileType.
        /// </summary>
        public CyFileType FileType
        {
            get { return this.fileType; }
        }

        /// <summary>
        /// Optional custom file type id.
        /// </summary>
        public int CustomFileTypeID
        {
            get { return this.customFileTypeId; }
        }

        /// <summary>
        /// Localized category name.
        /// </summary>
        public string LocalizedCategoryName
        {
            get { return this.localizedCategoryName; }
        }

        /// <summary>
        /// File type specific default paths.
        /// Derived from the Path chunks (CHIT_PATH_FILEHEAD) 
        /// inside a CYP file.
        /// </summary>
        public PathList DefaultPaths
        {
            get { return this.defaultPaths; }
        }

        /// <summary>
        /// Depending on the type IFileTypeCategory supports file type 
        /// specific additionals flags. 
        /// </summary>
        public FileTypeCategoryFlags Flags
        {
            get { return this.flags; }
            set { this.flags = value; }
        }

        /// <summary>
        /// Makes it easier to read the properties/data head 
        /// information of a file.
        /// </summary>
        public IORegister IORegister
        {
            get 
            {
                return (this.fileType == CyFileType.Custom) ? 
                    IOManager.IORegistry[this.customFileTypeId] : 
                    IOManager.IORegistry[this.fileType];
            }
        }

        /// <summary>
        /// General category of this element (predefined system category).
        /// </summary>
        public FileTypeCategoryType CategoryType
        {
            get { return this.categoryType; }
        }

        #endregion // Properties
    }
}
