/*
 * Models a folder location that is either a real directory path or a virtual shell special folder,
 * and switches between the two as the caller navigates. Two static Hashtables are built once
 * through the Shell32 COM API and map the special folder types to their display titles and back.
 * The FolderItem constructor and MoveInside use the title-to-type table to turn shell items that
 * are not on the file system into special folders. The Path getter resolves virtual folders to
 * directories through Environment.GetFolderPath, while setting Path or SpecialFolderType flips the
 * virtual flag and replaces the other state. Equality and hashing compare the special type for
 * virtual folders and the stored path, ignoring case, otherwise.
 */
using System;
using System.Collections;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;

using Interop.Shell32;

namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// Represents a file system folder that contains a <see cref="FileSystemFolder.Path"/> or a special folder.
    /// </summary>
    public class FileSystemFolder
    {
        /// <summary>
        /// When true the folder is the shell special folder in _specialFolderType and _path is kept
        /// empty; when false _path holds the location and _specialFolderType keeps whatever value
        /// it last had.
        /// </summary>
        private bool _isVirtual;
        private string _path;
        private Shell32Api.ShellSpecialFolderType _specialFolderType;
        
        #region Constructors
        /// <summary>
        /// Starts as a non-virtual folder with an empty path, so Path returns an empty string until
        /// it is set.
        /// </summary>
        public FileSystemFolder()
        {
            _isVirtual = false;
            _path = string.Empty;
        }
        
        /// <summary>
        /// The path is stored as given, with no check or normalisation; a null path is accepted and
        /// later compares and hashes without throwing.
        /// </summary>
        public FileSystemFolder(string path)
        {
            _isVirtual = false;
            _path = path;
        }
        
        /// <summary>
        /// Marks the folder virtual, so Path resolves the type through the switch in the Path
        /// getter instead of returning _path.
        /// </summary>
        public FileSystemFolder(Shell32Api.ShellSpecialFolderType specialFolderType)
        {
            _isVirtual = true;
            _path = string.Empty;
            _specialFolderType = specialFolderType;
        }
        
        public FileSystemFolder(Interop.Shell32.FolderItem folderItem)
        {
            if ((object)folderItem == null)
            {
                throw new BaseArgumentNullException("specialFolder");
            }
            
            // If this is a file system folder then set the _path property.
            // And set _isVirtual to false.
            if (folderItem.IsFileSystem)
            {
                _isVirtual = false;
                _path = folderItem.Path;
            }
            else
            {
                _isVirtual = true;
                _path = string.Empty;
                // The item's display name is looked up in specialFolderTypes. A name that is not
                // a key there, such as Control Panel, keeps the enum's default type, Desktop.
                object type = specialFolderTypes[folderItem.Name];
                if (type != null) _specialFolderType = (Shell32Api.ShellSpecialFolderType)type;
            }
        }
        #endregion
        
        #region Members
        /// <summary>
        /// Gets a collection of folder names. If a folder name does not exist it will not be visible.
        /// </summary>
        public static readonly Hashtable specialFolderNames = GetNames();

        /// <summary>
        /// Gets a collection of special folders. If a folder does not exist it will not be visible.
        /// </summary>
        public static readonly Hashtable specialFolderTypes = GetTypes();

        /// <summary>
        /// Asks Shell32 for each of eleven special folders and records its title, skipping any
        /// folder the shell does not return or that has no title, so absent folders are simply
        /// missing from the table. The capacity of 11 matches those eleven lookups.
        /// </summary>
        private static Hashtable GetNames()
        {
            Hashtable types = null;
            try
            {
                types = new Hashtable(11);

                // Instantiate the Shell32 API.
                ShellClass objShell = new ShellClass();

                // Get folders.
                Folder folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.Desktop);
                // The three nested ifs skip a null folder, a null title and an empty title; each
                // later block repeats this pattern for the next folder type.
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.Desktop, folder.Title);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.MyComputer);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.MyComputer, folder.Title);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.MyDocuments);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.MyDocuments, folder.Title);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.MyNetworkPlaces);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.MyNetworkPlaces, folder.Title);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.MyPictures);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.MyPictures, folder.Title);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.Favorites);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.Favorites, folder.Title);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.Fonts);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.Fonts, folder.Title);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.History);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.History, folder.Title);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.Recent);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.Recent, folder.Title);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.Templates);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.Templates, folder.Title);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.UserProfile);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(Shell32Api.ShellSpecialFolderType.UserProfile, folder.Title);
            }
            catch(Exception ex)
            {
                // Any exception drops the partly filled table, so the static field becomes null
                // rather than holding some entries.
                Logging.Log(null, "Special Folders", ex, LoggingType.ExceptionCaught);
                return null;
            }
            return types;
        }

        /// <summary>
        /// Makes the same eleven lookups as GetNames, but with the title as key and the type as
        /// value. Because titles are keys, two special folders that report the same title make Add
        /// throw, and the catch then turns the whole table into null.
        /// </summary>
        private static Hashtable GetTypes()
        {
            Hashtable types = null;
            try
            {
                types = new Hashtable(11);

                // Instantiate the Shell32 API.
                ShellClass objShell = new ShellClass();

                // Get folders.
                Folder folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.Desktop);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.Desktop);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.MyComputer);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.MyComputer);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.MyDocuments);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.MyDocuments);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.MyNetworkPlaces);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.MyNetworkPlaces);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.MyPictures);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.MyPictures);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.Favorites);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.Favorites);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.Fonts);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.Fonts);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.History);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.History);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.Recent);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.Recent);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.Templates);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.Templates);

                folder = objShell.NameSpace(Shell32Api.ShellSpecialFolderType.UserProfile);
                if (folder != null) if (folder.Title != null) if (folder.Title.Length > 0) types.Add(folder.Title, Shell32Api.ShellSpecialFolderType.UserProfile);
            }
            catch(Exception ex)
            {
                Logging.Log(null, "Special Folders", ex, LoggingType.ExceptionCaught);
                return null;
            }
            return types;
        }

        public bool IsVirtual
        {
            get
            {
                return _isVirtual;
            }
        }
        
        /// <summary>
        /// For a virtual folder the path is computed on each read from the special type rather than
        /// stored.
        /// </summary>
        public string Path
        {
            get
            {
                if (_isVirtual)
                {
                    // MyNetworkPlaces, Fonts and any type without a case here all yield an empty
                    // string, so an empty Path does not by itself mean the folder is unset.
                    switch (_specialFolderType)
                    {
                        case Shell32Api.ShellSpecialFolderType.Desktop:
                            return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);
                        case Shell32Api.ShellSpecialFolderType.MyComputer:
                            return Environment.GetFolderPath(Environment.SpecialFolder.MyComputer);
                        case Shell32Api.ShellSpecialFolderType.MyDocuments:
                            return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
                        case Shell32Api.ShellSpecialFolderType.MyNetworkPlaces:
                            return string.Empty;
                        case Shell32Api.ShellSpecialFolderType.MyPictures:
                            return Environment.GetFolderPath(Environment.SpecialFolder.MyPictures);
                        case Shell32Api.ShellSpecialFolderType.Favorites:
                            return Environment.GetFolderPath(Environment.SpecialFolder.Favorites);
                        case Shell32Api.ShellSpecialFolderType.Fonts:
                            return string.Empty;
                        case Shell32Api.ShellSpecialFolderType.History:
                            return Environment.GetFolderPath(Environment.SpecialFolder.History);
                        case Shell32Api.ShellSpecialFolderType.Recent:
                            return Environment.GetFolderPath(Environment.SpecialFolder.Recent);
                        case Shell32Api.ShellSpecialFolderType.Templates:
                            return Environment.GetFolderPath(Environment.SpecialFolder.Templates);
                        // UserProfile resolves to the same directory as MyDocuments.
                        case Shell32Api.ShellSpecialFolderType.UserProfile:
                            return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
                    }
                    return string.Empty;
                }
                else
                {
                    return _path;
                }
            }
            // The comparison is against the stored _path, ignoring case, and not against the
            // computed path. A virtual folder holds an empty _path, so assigning an empty string
            // leaves it virtual, while any other value, even the directory a special folder
            // resolves to, makes it a plain path folder. _specialFolderType is left unchanged.
            set
            {
                if (string.Compare(_path, value, true) == 0) return;
                _isVirtual = false;
                _path = value;
            }
        }
        
        /// <summary>
        /// After a switch to a path folder the getter still returns the last special type, so check
        /// IsVirtual before relying on it.
        /// </summary>
        public Shell32Api.ShellSpecialFolderType SpecialFolderType
        {
            get
            {
                return _specialFolderType;
            }
            // Assigning the current type to a folder that is already virtual returns early; any
            // other assignment makes the folder virtual and drops its path, including on a path
            // folder whose stale type equals the value.
            set
            {
                if (this._isVirtual)
                {
                    if (this._specialFolderType == value) return;
                }
                this._specialFolderType = value;
                this._isVirtual = true;
                this._path = string.Empty;
            }
        }
        #endregion
        
        #region Methods
        /// <summary>
        /// Copies all three fields, so the destination becomes equal to this folder; copying to
        /// itself or to null does nothing.
        /// </summary>
        public void CopyValuesTo(FileSystemFolder destination)
        {
            if ((object)destination == (object)this || (object)destination == null) return;
            destination._specialFolderType = this._specialFolderType;
            destination._isVirtual = this._isVirtual;
            destination._path = this._path;
        }
        
        /// <summary>
        /// The mirror of CopyValuesTo, pulling the three fields from source into this instance,
        /// with the same no-op for itself and null.
        /// </summary>
        public void CopyValuesFrom(FileSystemFolder source)
        {
            if ((object)source == (object)this || (object)source == null) return;
            this._specialFolderType = source._specialFolderType;
            this._isVirtual = source._isVirtual;
            this._path = source._path;
        }
        
        /// <summary>
        /// A null item or one that is not a folder is ignored and the location stays unchanged. A
        /// virtual item whose name is not in specialFolderTypes is also ignored here, whereas the
        /// FolderItem constructor falls back to Desktop.
        /// </summary>
        public void MoveInside(Interop.Shell32.FolderItem folderItem)
        {
            if ((object)folderItem == null || !folderItem.IsFolder) return;

            if (folderItem.IsFileSystem)
            {
                _isVirtual = false;
                _path = folderItem.Path;
            }
            else
            {
                object type = specialFolderTypes[folderItem.Name];
                if (type == null) return;
                // These assignments keep the setter's early return harmless: if the type equals
                // the stale _specialFolderType, the setter returns at once and the folder is still
                // fully switched to virtual with an empty path.
                _isVirtual = true;
                _path = string.Empty;
                SpecialFolderType = (Shell32Api.ShellSpecialFolderType)type;
            }
        }
        
        /// <summary>
        /// Desktop is the top and stays put, and every other special folder goes straight to
        /// Desktop. A drive root goes to MyComputer, and any other path goes to its parent
        /// directory.
        /// </summary>
        public void MoveUpwards()
        {
            if (IsVirtual)
            {
                switch (SpecialFolderType)
                {
                    case Brivelin.PrilaZo.Win32.Shell32Api.ShellSpecialFolderType.Desktop:
                        // We do nothing, this is the end of the road.
                        break;
                    default:
                        SpecialFolderType = Shell32Api.ShellSpecialFolderType.Desktop;
                        break;
                }
            }
            else
            {
                // Example: C:\ has the root C:\, so the folder becomes MyComputer; C:\Data differs
                // from its root C:\ and takes the else branch.
                if (string.Compare(Path, System.IO.Path.GetPathRoot(Path), true) == 0)
                {
                    SpecialFolderType = Shell32Api.ShellSpecialFolderType.MyComputer;
                }
                else
                {
                    // Appending .. and letting GetFullPath resolve it gives the parent:
                    // C:\Data\Reports becomes C:\Data\Reports\.. and then C:\Data, and C:\Data\
                    // becomes C:\Data\.. and then C:\. The EndsWith check avoids a doubled
                    // separator when the path already ends in one.
                    Path = System.IO.Path.GetFullPath((Path.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString())) ? Path + ".." : Path + @"\..");
                }
            }
        }
        #endregion
        
        #region Operators
        /// <summary>
        /// Testing reference equality first also makes two nulls equal; a null against a non-null
        /// is unequal, and otherwise Equals decides.
        /// </summary>
        public static bool operator ==(FileSystemFolder folder1, FileSystemFolder folder2)
        {
            if ((object)folder1 == (object)folder2) return true;
            if ((object)folder1 == null || (object)folder2 == null) return false;
            return folder1.Equals(folder2);
        }

        public static bool operator !=(FileSystemFolder folder1, FileSystemFolder folder2)
        {
            return !(folder1 == folder2);
        }

        /// <summary>
        /// A virtual folder equals another only if that one is virtual with the same special type,
        /// and the path is not consulted. A path folder compares its stored path with the other's
        /// stored path, ignoring case under the current culture.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null) return false;
            FileSystemFolder folder = obj as FileSystemFolder;
            if (folder != null)
            {
                if (_isVirtual)
                {
                    if (_isVirtual != folder._isVirtual || _specialFolderType != folder._specialFolderType)
                    {
                        return false;
                    }
                }
                else
                {
                    return (string.Compare(_path, folder._path, true) == 0);
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Mirrors Equals: virtual folders hash their type, and path folders hash the path with the
        /// same current-culture, case-insensitive rule that string.Compare with true uses, so paths
        /// that differ only in case hash alike; a null path hashes to 0.
        /// </summary>
        public override int GetHashCode()
        {
            return _isVirtual ? _specialFolderType.GetHashCode() : (_path == null ? 0 : StringComparer.CurrentCultureIgnoreCase.GetHashCode(_path));
        }
        #endregion
    }
}
