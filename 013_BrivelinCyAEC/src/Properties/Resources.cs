// stand-in: the part's resource strings (no resx in the sources); each member holds its own name.
namespace Brivelin.CyAEC.Properties
{
    /// <summary>
    /// stand-in: the part's resource strings (no resx in the sources); the table is in no file, so each member holds its own name.
    /// </summary>
    internal static class Resources
    {
        /// <summary>
        /// Each getter here returns the literal text of its own name, with no resource lookup and
        /// no culture. Every call therefore yields the same string, and a caller that displays it
        /// shows the identifier itself.
        /// </summary>
        public static string IDS_CONSTRUCTION_REC
        {
            get { return "IDS_CONSTRUCTION_REC"; }
        }

        /// <summary>
        /// A message built from an IDS_ERROR_ key gets the key name as its text. For example,
        /// IDS_ERROR_INVALID_PARAM yields the string IDS_ERROR_INVALID_PARAM.
        /// </summary>
        public static string IDS_ERROR_CYG_HEADER
        {
            get { return "IDS_ERROR_CYG_HEADER"; }
        }

        public static string IDS_ERROR_INVALID_CASEMENT_TYPE
        {
            get { return "IDS_ERROR_INVALID_CASEMENT_TYPE"; }
        }

        public static string IDS_ERROR_INVALID_FRAME
        {
            get { return "IDS_ERROR_INVALID_FRAME"; }
        }

        public static string IDS_ERROR_INVALID_PARAM
        {
            get { return "IDS_ERROR_INVALID_PARAM"; }
        }

        public static string IDS_ERROR_INVALID_SOURCE
        {
            get { return "IDS_ERROR_INVALID_SOURCE"; }
        }

        public static string IDS_ERROR_INVALID_TARGET
        {
            get { return "IDS_ERROR_INVALID_TARGET"; }
        }

        /// <summary>
        /// IDS_ERROR_LOADING_OPENCONSTRUCTION and IDS_ERROR_NO_OPENCONSTRUCTION are two separate
        /// literals, so code that compares returned texts can tell them apart.
        /// </summary>
        public static string IDS_ERROR_LOADING_OPENCONSTRUCTION
        {
            get { return "IDS_ERROR_LOADING_OPENCONSTRUCTION"; }
        }

        public static string IDS_ERROR_LOAD_FAILED
        {
            get { return "IDS_ERROR_LOAD_FAILED"; }
        }

        public static string IDS_ERROR_NO_OPENCONSTRUCTION
        {
            get { return "IDS_ERROR_NO_OPENCONSTRUCTION"; }
        }

        public static string IDS_ERROR_SERIALIZATION_FAILED
        {
            get { return "IDS_ERROR_SERIALIZATION_FAILED"; }
        }

        public static string IDS_ERR_PREVIEW_EXP
        {
            get { return "IDS_ERR_PREVIEW_EXP"; }
        }

        /// <summary>
        /// adminPassword and password return only their names; nothing in this class reads, stores
        /// or checks a value.
        /// </summary>
        public static string adminPassword
        {
            get { return "adminPassword"; }
        }

        public static string catExistMessageCaption
        {
            get { return "catExistMessageCaption"; }
        }

        public static string categoryExistMessage
        {
            get { return "categoryExistMessage"; }
        }

        public static string categoryName
        {
            get { return "categoryName"; }
        }

        public static string chooseVisualisationFile
        {
            get { return "chooseVisualisationFile"; }
        }

        public static string copyMaterial
        {
            get { return "copyMaterial"; }
        }

        public static string copyPastedMaterial
        {
            get { return "copyPastedMaterial"; }
        }

        public static string exAddCat
        {
            get { return "exAddCat"; }
        }

        public static string exAddMat
        {
            get { return "exAddMat"; }
        }

        /// <summary>
        /// infixCount3 returns its name unchanged; the getter holds no count and does no
        /// formatting.
        /// </summary>
        public static string infixCount3
        {
            get { return "infixCount3"; }
        }

        public static string matExistMessageCaption
        {
            get { return "matExistMessageCaption"; }
        }

        public static string matImageRemove
        {
            get { return "matImageRemove"; }
        }

        public static string matNameError
        {
            get { return "matNameError"; }
        }

        public static string matNameErrorCaption
        {
            get { return "matNameErrorCaption"; }
        }

        public static string matPictuteRemoveQuestion
        {
            get { return "matPictuteRemoveQuestion"; }
        }

        /// <summary>
        /// These getters never reach a ResourceManager, unlike those of Strings in
        /// Brivelin.CyAEC.Resources. Setting Strings.Culture therefore has no effect on anything
        /// returned here.
        /// </summary>
        public static string materialCategory
        {
            get { return "materialCategory"; }
        }

        public static string newMaterial
        {
            get { return "newMaterial"; }
        }

        public static string noMaterialSelected
        {
            get { return "noMaterialSelected"; }
        }

        public static string noMaterialToCopy
        {
            get { return "noMaterialToCopy"; }
        }

        public static string outsideProjectMaterial
        {
            get { return "outsideProjectMaterial"; }
        }

        public static string password
        {
            get { return "password"; }
        }

        /// <summary>
        /// passwordFalse, passwordInitialText and wrongPasswordMsg are three distinct literals.
        /// Comparisons against them are exact and case-sensitive under ordinary string equality.
        /// </summary>
        public static string passwordFalse
        {
            get { return "passwordFalse"; }
        }

        public static string passwordInitialText
        {
            get { return "passwordInitialText"; }
        }

        public static string removeCategory
        {
            get { return "removeCategory"; }
        }

        public static string removeCategoryQuestion
        {
            get { return "removeCategoryQuestion"; }
        }

        public static string removeMaterialCaption
        {
            get { return "removeMaterialCaption"; }
        }

        public static string removeMaterialQuestion
        {
            get { return "removeMaterialQuestion"; }
        }

        public static string renameCategory
        {
            get { return "renameCategory"; }
        }

        public static string renameMaterial
        {
            get { return "renameMaterial"; }
        }

        /// <summary>
        /// wrongPasswordMsg is the last member. A new entry needs a getter of the same form,
        /// because the class has no table to extend.
        /// </summary>
        public static string wrongPasswordMsg
        {
            get { return "wrongPasswordMsg"; }
        }
    }
}
