using System;
using System.IO;
using Brivelin.PrilaZo;
using ICSharpCode.SharpZipLib.Zip;

namespace Brivelin.CyCatalog
{
    /// <summary>
    /// Unpacks the archive of a catalog information node (InfoFile) into its own folder
    /// (UnpackFolder), so its viewer can start from there.
    /// </summary>
    internal class DatabaseHandler
    {
        private string infoFile = string.Empty;
        private string unpackFolder = string.Empty;

        public string InfoFile
        {
            get { return infoFile; }
            set { infoFile = value; }
        }

        public string UnpackFolder
        {
            get { return unpackFolder; }
            set { unpackFolder = value; }
        }

        /// <summary>
        /// Extracts the archive; true when the folder holds its files. A failure is logged.
        /// </summary>
        public bool UnpackArchive()
        {
            try
            {
                if (!File.Exists(infoFile))
                    return false;
                Directory.CreateDirectory(unpackFolder);
                new FastZip().ExtractZip(infoFile, unpackFolder, null);
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, "UnpackArchive", ex.Message, LoggingType.Error);
                return false;
            }
        }
    }
}
