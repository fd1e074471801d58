using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Specialized;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Materials
{
    /// <summary>
    /// This class provides the database of AEC materials.
    /// The database is stored in two CyConfig databases, one that stores the built-in materials, and one that
    /// stores the user-defined materials.
    /// </summary>
    /// 
    public class AECMaterialDatabase
    {
        #region Static and constant members

        public static readonly char[] InvalidCharacters = new char []{'\\'};
        
        /// <summary>
        /// The AECMaterialDatabase's root category.
        /// </summary>        
        private readonly AECMaterialCategory _root;
        
        public AECMaterialCategory Root
        {
            get
            {
                return this._root;
            }
        }

        public const String USER_PREFIX = @"#UserPre##";

        #endregion

        #region Member variables

        /// <summary>
        /// The table of default materials.
        /// </summary>
        readonly SortedList _defaultMaterials = new SortedList();

        #endregion

        #region Constructor
        /// <summary>
        /// Creates an AEC Material database instance.
        /// </summary>
        public AECMaterialDatabase()
        {
            this._root = new AECMaterialCategory(ResourceHelper.GetString("DbRootCategory"));            
        }

        #endregion
        
        #region Public members
        
        public void ReadDefaults()
        {
            CyConfig defaultConfig = null;

            try
            {
                //check user directory first
                string UserDefaultDatabase = Path.Combine(GlobalConfig.AppCulturePath, ResourceHelper.GetString("DefaultMaterialFile") +
                                                         CyConfig.DefaultConfigExtension);
                // A file in the culture folder takes priority over the copy embedded as a
                // resource.
                if (File.Exists(UserDefaultDatabase))
                    defaultConfig = new CyConfig(UserDefaultDatabase);
                else
                    defaultConfig = new CyConfig(ResourceHelper.GetString("DefaultMaterialFile"), false, CyConfigStorageType.Resource);
            }
            catch (Exception ex)
            {
                Logging.Log(this, Txt._Failureread_DatabaseInResourceStream, ex, LoggingType.Error);
            }
            // When the defaults cannot be read, the previous table is kept instead of being
            // cleared.
            if (defaultConfig == null || defaultConfig.Categories.Count < 1)
                return;

            _defaultMaterials.Clear();

            // All materials are in the root
            foreach (CyConfigOption option in defaultConfig.Categories[0].Options)
            {
                if (option.ValueType == CyConfigValueType.SystemString)
                {
                    // SortedList.Add throws on a duplicate key. Inside this loop nothing catches
                    // that, so a repeated option name makes the method throw part way through.
                    if (option.Value != null)
                        _defaultMaterials.Add(option.ItemName, option.Value);
                }
            }        
        }

        /// <summary>
        /// Returns the default material name corresponding to the specified key.
        /// </summary>
        /// <param name="key">The element key (rw, hv, walkway, walkarea)</param>
        /// <returns>The default material name corresponding to the specified key, if any, else null.</returns>
        public string GetDefaultMaterialName(string key)
        {
            // The SortedList indexer returns null for a missing key, so this gives null rather
            // than throwing. A null key throws ArgumentNullException.
            return this._defaultMaterials[key] as string;
        }

        /// <summary>
        /// The user library file in GlobalConfig.UserMaterialPath, or an empty string when that
        /// path is not set or its folder does not exist.
        /// </summary>
        private static string GetUserMaterialDatabasePath()
        {
            //is user material path defined, and does it exist on disk?
            if (string.IsNullOrEmpty(GlobalConfig.UserMaterialPath) || !Directory.Exists(GlobalConfig.UserMaterialPath))
                return string.Empty;

            return System.IO.Path.Combine(GlobalConfig.UserMaterialPath, ResourceHelper.GetString("UserMaterialDatabaseName") +
                                          CyConfig.DefaultConfigExtension);
        }

        /// <summary>
        /// Reads materials from the built-in materials database.
        /// </summary>
        public void ReadDatabase()
        {
            CyConfig configDB = null;
            CyConfig userDB = null;

            #region Opening the _BuiltInMaterialDatabaseName database.
            try
            {

                string BuiltInDatabase = System.IO.Path.Combine(GlobalConfig.AppCulturePath, ResourceHelper.GetString("BuiltInMaterialDatabaseName") +
                                                            CyConfig.DefaultConfigExtension);

                if (File.Exists(BuiltInDatabase))
                {
                    configDB = new CyConfig(BuiltInDatabase);
                }
                else
                {
                    configDB = new CyConfig(ResourceHelper.GetString("BuiltInMaterialDatabaseName"), false, CyConfigStorageType.Resource);
                }

            }
            catch (Exception ex)
            {
                Logging.Log(this, Txt._FailOpeningBuiltInMaterialDB, ex, LoggingType.Error);
            }
            #endregion


            #region Opening the user-defined data.

            userDB = null;
            try
            {

                string UserMaterialDatabasePath = GetUserMaterialDatabasePath();

                // A user path that is set but gave no database path names a missing folder.
                if (UserMaterialDatabasePath.Length == 0 && !string.IsNullOrEmpty(GlobalConfig.UserMaterialPath))
                {                        
                    // The missing folder is reported to the user, but loading still continues,
                    // using the fallback library.
                    DialogResult ShowErrorResult = MessageBox.Show(String.Format(Txt._UserDefinedMaterialPathNotFoundFailover, GlobalConfig.UserMaterialPath));
                }

                // When no user path is set, or the folder is missing, the path stays empty.
                // File.Exists returns false for an empty string, so the code falls back to a new
                // empty user library.
                if (File.Exists(UserMaterialDatabasePath))
                {

                    userDB = new CyConfig(UserMaterialDatabasePath);
                }
                else
                {
                    // The fallback library may have no categories at all. The check below adds the
                    // top user category so that the user tree always has a root.
                    userDB = new CyConfig(ResourceHelper.GetString("UserMaterialDatabaseName"), true);
                }

                //Ensure that the top category is set
                if (userDB.Categories.Count < 1)
                {
                    CyConfigCategory catTopUserLib =
                          new CyConfigCategory(ResourceHelper.GetString("DbUserRootCategory"), Txt._TopLevelUserCategory);                                    

                    int param1 = userDB.Categories.Add(catTopUserLib);                
                }
            }

            catch (Exception ex)
            {
                Logging.Log(this, Txt._FailOpeningUserMaterialDB, ex, LoggingType.Error);
            }
            #endregion
                        
            // Recursively fill in the database from the database facility (internal database + user database)
            this._root.Children.Clear();

            // The user library is loaded before the built-in one. This order keeps the user root
            // at index 0 and makes FindMaterial, which returns the first match, prefer a user
            // material over a built-in one of the same name.
            if (userDB != null)
            {
                
                //Load user data                
                if (userDB.Categories.Count > 0)
                {
                    
                    //make sure to do the user first                    
                    ReadDatabaseBranch(userDB.Categories, this._root, true);
                    // This relies on the user library having been loaded first into an empty root,
                    // so that Children[0] is the top user category. If the built-in library is
                    // loaded before this line, that index points at a built-in category instead.
                    AECMaterialCategory userRoot = Root.Children[0];
                    ReadBranch(userRoot, true);
                    
                    //Now do the builtin
                }
            }
                        
            if (configDB != null)
            {
                if (configDB.Categories.Count > 0)
                {
                    ReadDatabaseBranch(configDB.Categories, this._root, false);
                }
            }
        }

        /// <summary>
        /// Reads materials from the built-in materials database and user library for the given category.
        /// </summary>
        private void ReadBranch(AECMaterialCategory category, bool isUser)
        {
            try
            {
                if (category == null)
                    return;

                // Sets category and materials values from configuration options
                bool syncAmbientColors = true;
                category.ReadOptions(syncAmbientColors);

                if (isUser)
                {
                    // browse the user tree
                    foreach (AECMaterialCategory subcat in category.Children)
                    {
                        ReadBranch(subcat, isUser);
                    }
                }
            }
            catch (Exception ex)
            {                
                // Only the stack trace is logged, not the exception message. Reading stops for
                // this branch but carries on for its siblings.
                Logging.Log(this, ex.StackTrace);
            }
        }
               
        /// <summary>
        /// Writes materials to the database.
        /// </summary>
        public void WriteDatabase()
        {
            CyConfig configDB = null;
            CyConfig userDB = null;
            try
            {
                string BuiltInDatabase = System.IO.Path.Combine(GlobalConfig.AppCulturePath, ResourceHelper.GetString("BuiltInMaterialDatabaseName") +
                                                           CyConfig.DefaultConfigExtension);

                if (File.Exists(BuiltInDatabase))
                {
                    configDB = new CyConfig(BuiltInDatabase);
                }
                else
                {
                    configDB = new CyConfig(ResourceHelper.GetString("BuiltInMaterialDatabaseName"), false, CyConfigStorageType.Resource);
                }
                                
                // The user library is opened from the same place ReadDatabase reads it from.
                string UserMaterialDatabasePath = GetUserMaterialDatabasePath();

                if (File.Exists(UserMaterialDatabasePath))
                    userDB = new CyConfig(UserMaterialDatabasePath);
                else
                    userDB = new CyConfig(ResourceHelper.GetString("UserMaterialDatabaseName"), true);

            }
            catch(Exception ex)
            {
                Logging.Log(this, Txt._OpenMaterialDatabasePersistenceFailure, ex, LoggingType.Error);
            }

            if (configDB == null || userDB == null)
                return;

            // Both stores are rebuilt from scratch out of the in-memory tree. Anything not in the
            // tree is dropped from them when they are persisted.
            configDB.Categories.Clear();
            userDB.Categories.Clear();

            // Recursively fill in the up-to-date databases from the old ones
            try
            {
                // Persistence is suppressed while the whole tree is copied, so each store is saved
                // once at the end rather than on every change. The finally block saves whatever
                // was written, even if copying throws partway through.
                configDB.SuppressPersistence = true;
                userDB.SuppressPersistence = true;

                WriteDatabaseBranch(configDB.Categories, userDB.Categories, this._root);
            }
            finally
            {
                configDB.SuppressPersistence = false;
                if (configDB.HasUnpersistedChanges)
                    configDB.PersistChanges();

                userDB.SuppressPersistence = false;
                if (userDB.HasUnpersistedChanges)
                    userDB.PersistChanges();
            }
        }

        /// <summary>
        /// Attempts to create a material.
        /// </summary>
        /// <param name="nameOrToken">The specified material's name or token.</param>
        /// <param name="instantiateVisuMaterial">True to instantiate the material's linked visu material.</param>
        /// <param name="createDefaultIfNotFound">True to create the default material if none found (baseColor becomes the same baseColor than the
        /// material that is normally given to the new physical object),
        /// else false to return null if no material is found.</param>
        /// <returns></returns>
        public AECMaterial CreateMaterial(string nameOrToken, bool instantiateVisuMaterial, bool createDefaultIfNotFound)
        {
            AECMaterial createdMat;            

            AECMaterial templateMat = this.FindMaterial(nameOrToken);
            // With no template, createDefaultIfNotFound decides between returning null and
            // building a new material with the default name.
            if (templateMat == null)
            {
                if (createDefaultIfNotFound)
                {
                    createdMat = new AECMaterial(ResourceHelper.GetString("DefaultMaterialName"));
                }
                else
                {
                    return null;
                }
            }
            else
            {
                // Use the clone operation
                createdMat = templateMat.Clone() as AECMaterial;
                
            }

            // Do not create a visu material if not wanted
            if (instantiateVisuMaterial)
            {
                // A material built from scratch has no visu material to load, so a default one is
                // created. A clone loads the visu material of its source.
                if (templateMat == null)
                    createdMat.CreateDefaultVisuMaterial();
                else
                    createdMat.LoadVisuMaterial();
            }
            return createdMat;
        }

        /// <summary>
        /// Makes sure that the database does not contain any violation to write conventions.
        /// </summary>
        /// <param name="showUserMessage">True to inform the user about invalidities.</param>
        /// <returns>True if no violation was detected.</returns>
        public bool UserValidation(bool showUserMessage)
        {
            bool isValid = true;


            #region Checks for forbidden naming conventions
            StringCollection forbidden = new StringCollection();
            // Every violation is gathered before anything is shown, so the user sees one message
            // per kind of problem rather than one per name.
            CheckWriteNames(this._root, forbidden);
            if (forbidden.Count > 0)
            {
                isValid = false;
                if (showUserMessage)
                {
                    StringBuilder message = new StringBuilder(ResourceHelper.GetString("DbUserImpossibleWrite"));
                    message.Append(Environment.NewLine);

                    message.Append(Txt._ForNamingConventionYoucannotUse);

                    // Each invalid character is written out, with ")(" placed between neighbours
                    // and none after the last. With the single backslash, the output is just "\".
                    for (int i = 0; i < InvalidCharacters.Length; i++)
                    {
                        message.Append(InvalidCharacters[i]);
                        if (i < InvalidCharacters.Length - 1)
                            message.Append(")(");
                    }
                    message.Append(Txt._Since);
                    message.Append(Environment.NewLine);
                    foreach (String item in forbidden)
                    {
                        message.Append(item);
                        message.Append(Environment.NewLine);
                    }

                    MessageBox.Show(null, message.ToString(), ResourceHelper.GetString("MsgBoxWarningBoxCaption"), MessageBoxButtons.OK,
                                    MessageBoxIcon.Error);
                }

            }
            #endregion 
            #region Checks for homonym

            StringCollection homonyms = new StringCollection();
            StringCollection testAlreadyMet = new StringCollection();
            CheckHomonyms(this._root, testAlreadyMet, homonyms);

            if (homonyms.Count > 0)
            {
                // Both checks always run, even when the first one has already failed, so
                // validation reports every problem at once.
                isValid = false;
                if (showUserMessage)
                {
                    StringBuilder message = new StringBuilder(ResourceHelper.GetString("DbUserImpossibleWrite"));
                    message.Append(Environment.NewLine);
                    foreach (String item in homonyms)
                    {
                        message.Append(item);
                        message.Append(Environment.NewLine);
                    }

                    DialogResult ignoredResult;
                    ignoredResult = MessageBox.Show(null, message.ToString(), ResourceHelper.GetString("MsgBoxWarningBoxCaption"), MessageBoxButtons.OK,
                                    MessageBoxIcon.Error);
                }
            }

            #endregion

            return isValid;
        }

        /// <summary>
        /// Returns the appropriate material in database based on the given name.
        /// </summary>
        /// <param name="nameOrToken">The material's name or token.</param>
        /// <returns>the appropriate material if found, else null.</returns>
        public AECMaterial FindMaterial(string nameOrToken)
        {
            return FindMaterialBase(this._root, nameOrToken);
        }




        /// <summary>
        /// Strips the given name from the user cue.
        /// </summary>
        /// <param name="name">The initial name.</param>
        /// <returns>The string that does not bear the user prefix.</returns>
        public static string StripPrefix(string name)
        {
            // Replace removes every occurrence of the prefix, not just the leading one. For
            // example, "#UserPre##a#UserPre##" becomes "a".
            if (name.StartsWith(USER_PREFIX))
                return name.Replace(USER_PREFIX, String.Empty);
            return name;
        }

        /// <summary>
        /// Stores name in DB.
        /// </summary>
        /// <param name="name">The name to be added to.</param>
        /// <param name="isUser">True to the expression with the user prefix.</param>
        /// <returns>The name with or without the user prefix</returns>
        public static string AddPrefix(string name, bool isUser)
        {
            string ret;
            if (isUser)
            {
                // Prefixing is idempotent: a name that already carries the prefix is returned
                // unchanged.
                if (name.StartsWith(USER_PREFIX))
                {
                    ret = name;
                }
                else                
                    ret = String.Format(Txt._AddUserExpression, AECMaterialDatabase.USER_PREFIX, name);

            }
            else
                ret = name;
            return ret;
        }
                
        #endregion        

        #region Private members

        /// <summary>
        /// Returns the appropriate material in database based on the given name.
        /// </summary>
        /// <param name="cat">The parent category.</param>
        /// <param name="nameOrToken">The material's name or token.</param>
        /// <returns>the appropriate material, if any, else null.</returns>
        private static AECMaterial FindMaterialBase(AECMaterialCategory cat, string nameOrToken)
        {
            // A null or empty key returns null at once, so nothing empty can match a material with
            // an empty name or token.
            if (nameOrToken == null || nameOrToken.Length == 0)
                return null;

            foreach (AECMaterial mat in cat.Materials)
            {
                // Both the name and the token are compared case-insensitively. A material's own
                // materials are checked before its sub-categories, and the first match found
                // depth-first wins, so duplicate names resolve to the earliest one.
                if (String.Compare(mat.Name, nameOrToken, true) == 0)
                    return mat;
                else if (String.Compare(mat.Token, nameOrToken, true) == 0)
                    return mat;                
            }

            foreach (AECMaterialCategory subcat in cat.Children)
            {
                AECMaterial searchRes = AECMaterialDatabase.FindMaterialBase(subcat, nameOrToken);
                if (searchRes != null)
                    return searchRes;                
            }
            return null;
        }

        private static void ReadDatabaseBranch(CyConfigCategoryCollection collection, AECMaterialCategory parent, bool isUserMaterial)
        {
            // browse the config tree
            foreach (CyConfigCategory configChildCat in collection)
            {
                string catname = configChildCat.ItemName;
                // Only user categories get the prefix, so two libraries can hold the same name and
                // still stay apart in the shared tree. A name that already has the prefix is kept
                // as it is, so a stored name never ends up prefixed twice.
                if(!catname.StartsWith(USER_PREFIX)&&isUserMaterial)
                    catname = String.Format(Txt._AddUserExpression, USER_PREFIX, configChildCat.ItemName);

                if (configChildCat.Options.Count > 0)   // Leaf category found -> no more categories.
                {
                    AECMaterial newMaterial = new AECMaterial();

                    if (newMaterial.ReadFromConfig(configChildCat)) // Read all material information
                    {
                        newMaterial.Name = catname;
                        parent.Materials.Add(newMaterial);
                    }
                }
                else    // Non-leaf category -> browse this category.
                {
                    AECMaterialCategory parentOfCurrentCategory = new AECMaterialCategory(catname, parent);                    
                    parentOfCurrentCategory.SetUserMaterial(isUserMaterial);
                    parent.Children.Add(parentOfCurrentCategory);
                    ReadDatabaseBranch(configChildCat.Categories, parentOfCurrentCategory, isUserMaterial);
                }
            }
        }

        private static void WriteDatabaseBranch(CyConfigCategoryCollection configDB,
                CyConfigCategoryCollection userDB,
                 AECMaterialCategory        parent)
        {
            foreach (AECMaterialCategory subCat in parent.Children)
            {
                CyConfigCategory curDestination = null;

                if (subCat.IsUserMaterial == false)
                {
                    // The indexer with true is taken to create the category when it is missing.
                    // The code dereferences the result without checking for null.
                    curDestination = configDB[subCat.Name, true];
                }
                else
                {
                    // The prefix is removed only from the stored name; the in-memory category
                    // keeps its user prefix.
                    curDestination = userDB[AECMaterialDatabase.StripPrefix(subCat.Name), true];
                }

                // Below the top level, every sub-category goes to the same store as its top-level
                // parent.
                WriteDatabaseBranch(curDestination.Categories, subCat);
            }
        }

        private static void WriteDatabaseBranch(CyConfigCategoryCollection destination, AECMaterialCategory parent)
        {
            foreach (AECMaterialCategory subCat in parent.Children)
            {
                WriteDatabaseBranch(destination[subCat.Name, true].Categories, subCat);
            }

            foreach (AECMaterial mat in parent.Materials)
            {
                if (parent.IsUserMaterial)
                {
                    // As above, this renames the material in memory so that it is stored without
                    // the user prefix.
                    if (mat.Name.StartsWith(AECMaterialDatabase.USER_PREFIX))
                        mat.Name = AECMaterialDatabase.StripPrefix(mat.Name);
                }
                // A material is stored as a category named after the material. ReadDatabaseBranch
                // recognises such categories as materials because they have options.
                CyConfigCategory curDest = destination[mat.Name, true];
                bool copiedVar = mat.WriteToConfig(curDest);
            }
        }

        private static void CheckWriteNames(AECMaterialCategory parent, StringCollection container)
        {
            foreach (AECMaterialCategory subCat in parent.Children)
            {
                // Invalid names are collected from the whole tree, categories and materials alike.
                // Nothing is renamed here.
                if (subCat.Name.IndexOfAny(InvalidCharacters) >= 0)
                    container.Add(subCat.Name);
                AECMaterialDatabase.CheckWriteNames(subCat, container);
            }

            foreach (AECMaterial mat in parent.Materials)
            {
                if(mat.Name.IndexOfAny(InvalidCharacters) >= 0)
                    container.Add(mat.Name);
            }
        }

        private static void CheckHomonyms(AECMaterialCategory parent, StringCollection testedAndOkValues, StringCollection homonyms)
        {
            foreach (AECMaterialCategory subCat in parent.Children)
            {
                // One set of names spans the whole tree, so categories and materials share a
                // single namespace. A name repeated n times is listed n-1 times.
                if (testedAndOkValues.Contains(subCat.Name))
                    homonyms.Add(subCat.Name);
                else
                    testedAndOkValues.Add(subCat.Name);

                AECMaterialDatabase.CheckHomonyms(subCat, testedAndOkValues, homonyms);
            }

            foreach (AECMaterial mat in parent.Materials)
            {
                if (testedAndOkValues.Contains(mat.Name))
                    homonyms.Add(mat.Name);
                else
                    testedAndOkValues.Add(mat.Name);
            }
        }

        #endregion
    }
}
