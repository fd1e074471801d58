// stand-in: the Shell32 COM folder, working on the plain file system.
using System.IO;

namespace Interop.Shell32
{
    /// <summary>
    /// Stand-in for a shell folder: a directory, titled by its own name.
    /// </summary>
    public class Folder
    {
        private readonly string path;

        public Folder(string path)
        {
            this.path = path;
        }

        public virtual string Title
        {
            get
            {
                string name = System.IO.Path.GetFileName(path.TrimEnd(System.IO.Path.DirectorySeparatorChar));
                return (name.Length > 0) ? name : path;
            }
        }

        public virtual FolderItem Self
        {
            get { return new FolderItem(path); }
        }
    }
}
