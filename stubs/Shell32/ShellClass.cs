// stand-in: the Shell32 COM shell object, working on the plain file system.
using System;
using System.IO;

namespace Interop.Shell32
{
    /// <summary>
    /// Stand-in for the shell object: NameSpace resolves a special folder id (the numbers of
    /// Environment.SpecialFolder) or a directory path to a <see cref="Folder"/>.
    /// </summary>
    public class ShellClass
    {
        /// <summary>
        /// Returns null when the id has no folder on this system or the path does not exist.
        /// </summary>
        public virtual Folder NameSpace(object vDir)
        {
            if (vDir == null)
                return null;
            string path = vDir as string;
            if (path == null)
            {
                path = Environment.GetFolderPath((Environment.SpecialFolder)Convert.ToInt32(vDir));
            }
            if (String.IsNullOrEmpty(path) || !Directory.Exists(path))
                return null;
            return new Folder(path);
        }
    }
}
