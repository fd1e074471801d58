// stand-in: the Shell32 COM folder item, working on the plain file system.
using System.IO;

namespace Interop.Shell32
{
    /// <summary>
    /// Stand-in for a shell folder item: a file or directory of the file system.
    /// </summary>
    public class FolderItem
    {
        private readonly string path;

        public FolderItem(string path)
        {
            this.path = path;
        }

        public virtual string Path
        {
            get { return path; }
        }

        public virtual string Name
        {
            get { return System.IO.Path.GetFileName(path); }
        }

        public virtual bool IsFolder
        {
            get { return Directory.Exists(path); }
        }

        /// <summary>
        /// Every item of this stand-in lives on the file system.
        /// </summary>
        public virtual bool IsFileSystem
        {
            get { return true; }
        }
    }
}
