using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// This is a simple list to hold our file type lists.
    /// </summary>
    [Serializable]
    public class FileTypeCategoryList : BaseList<IFileTypeCategory>
    {
        #region Constructors
        /// <summary>
        /// Create a default FileTypeCategoryList.
        /// </summary>
        public FileTypeCategoryList()
            : base()
        {
        }

        /// <summary>
        /// Create a FileTypeCategoryList with a specific capacity.
        /// </summary>
        /// <param name="capacity">The capacity this list will start with.</param>
        public FileTypeCategoryList(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// Creates another FileTypeCategoryList as a copy of the given FileTypeCategoryList.
        /// </summary>
        /// <param name="source">The FileTypeCategoryList to be copied to this one</param>
        public FileTypeCategoryList(FileTypeCategoryList source)
            : base(source)
        {
        }

        #endregion

        #region x deserialize/copy
        /// <summary>
        /// This function is protected, but not private because we want to be able to
        /// simply inherent from this class and reuse the functionallity, with the power of ISerializable.
        /// </summary>
        protected FileTypeCategoryList(SerializationInfo info,
            StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// Clones this object, and returns a clone of it (returned as an object).
        /// </summary>
        /// <returns>A clone of this FileTypeCategoryList (returned as an object).</returns>
        public override Object Clone()
        {
            return new FileTypeCategoryList(this);
        }

        /// <summary>
        /// This is used so that we don't have this zillion of casts in our implemnetation
        /// classes.
        /// </summary>
        public override Object Copy()
        {
            // The new list starts with this list's Count as capacity, so DeepCopyFieldsTo can fill
            // it without growing.
            FileTypeCategoryList source = new FileTypeCategoryList(Count);

            //now we need to get all the fields in our base to be copied to our new field.
            //thus no data is left uncopied.
            DeepCopyFieldsTo(source);

            return source;
        }
        #endregion

        /// <summary>
        /// Adds a IFileTypeCategory to the current end of this.
        /// </summary>
        /// <param name="fileTypeCategory">The IFileTypeCategory to be added to the end of this (cannot be null).</param>
        /// <returns>Returns the position into which the new element was inserted.</returns>
        public int Add(IFileTypeCategory fileTypeCategory)
        {
            if (fileTypeCategory == null)
            {
                throw new BaseArgumentNullException(A.PC.L(18599));
            }

            // The category is added before its index is taken, so Count - 1 is the position it was
            // just given.
            base.Add(fileTypeCategory);
            if (Equals(fileTypeCategory.CategoryID, FileTypeCategoryType.Custom))
            {
                // A Custom category's CustomCategoryID becomes its index in this list; for example
                // the fourth category added gets 3. The ID is therefore only meaningful within the
                // list it was last added to.
                fileTypeCategory.CustomCategoryID = Count - 1;
            }
            
            return Count - 1;
        }

        #region Custom Collection Accessors
        
        /// <summary>
        /// This is category ID accessor, so that we can get categories based not only on their raw index.
        /// </summary>
        /// <param name="categoryID">The cstegory ID that we shoudl try to satisfy.</param>
        public IFileTypeCategory this[Enum categoryID]
        {
            get
            {
                foreach (IFileTypeCategory category in this)
                {
                    if(category != null)
                    {
                        // A category matches either by its own CategoryID, or, if it is Custom,
                        // when its list index stored in CustomCategoryID equals the numeric value
                        // of the requested ID. The first match in list order wins; null entries
                        // are skipped.
                        if((Equals(category.CategoryID, categoryID)) || 
                            ((Equals(category.CategoryID, FileTypeCategoryType.Custom)) &&
                             (category.CustomCategoryID == Convert.ToInt32(categoryID))))
                        {
                            return category;
                        }
                    }
                }

                return null;
            }
        }
        #endregion
    }
}
