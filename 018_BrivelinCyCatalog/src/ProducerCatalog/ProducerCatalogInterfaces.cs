/*
 * Serves the producer catalog in three ways: ProducerCatalogSearchEventArgs carries a
 * ProducerCatalogFilter with a search click, ProducerCatalogZipFile extracts a zip archive into a
 * destination folder, and ProducerCatalogDesignerDocuments reads designer entries from an XML file
 * in a temporary directory. The document reader builds ProducerCatalogDesignerInfo records and
 * keeps only those whose Name passes AccessProvider.CheckNodeForFilter for at least one producer
 * node from the database at GlobalConfig.DatabasePath. GetSelectMediaList drives the chain: it
 * calls GetMediaList, which calls GetDocNames, and then calls GetProducerDocNamesPath for each
 * media entry, which in turn calls GetDocNamesPath. The three methods with done flags build their
 * list once per instance and return that same ArrayList afterwards, so TmpDir must be set before
 * the first call.
 */
using System;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using System.Xml.XPath;

using ICSharpCode.SharpZipLib.Zip;

using Brivelin.CyGUI.Controls.CatalogTreeView;
using Brivelin.PrilaZo;

using A;

namespace Brivelin.CyCatalog.ProducerCatalog
{
    /// <summary>
    /// This class allows us to pass additional information with our  
    /// search button click event.
    /// </summary>
    public class ProducerCatalogSearchEventArgs : EventArgs
    {
        /// <summary>
        /// The filter given to the constructor; a handler can replace it through the setter, and
        /// the getter returns the current reference.
        /// </summary>
        ProducerCatalogFilter _filter;

        public ProducerCatalogSearchEventArgs(ProducerCatalogFilter filter)
        {
            _filter = filter;
        }

        public ProducerCatalogFilter Filter
        {
            get
            {
                return _filter;
            }
            set
            {
                _filter = value;
            }
        }
    }
}

namespace Brivelin.CyCatalog.ProducerCatalog
{
    /// <summary>
    /// Contains all file information needed to unzip a producer catalog zip file
    /// </summary>
    internal class ProducerCatalogZipFile
    {
        /// <summary>
        /// Becomes true once both the source file and the destination directory are non-empty;
        /// UnZip returns false without doing anything while it is false.
        /// </summary>
        private	bool		_ready;
        private string      _sourceFile     = string.Empty;
        private string      _destinationDir = string.Empty;

        //
        // constructors
        //
        public  ProducerCatalogZipFile()
        {
        }

        /// <summary>
        /// Both arguments must be non-null, because their Length is read. Ready becomes true only
        /// when both are non-empty: for example ("cat.zip", "") leaves it false until
        /// DestinationDir is set.
        /// </summary>
        public  ProducerCatalogZipFile(string SrcFile, string DstDir)
        {
            _sourceFile     = SrcFile;
            _destinationDir = DstDir;

            if(SrcFile.Length > 0)
                if(DstDir.Length > 0)
                    _ready = true;
        }

        //
        // Properties
        // 
        public      string SourceFile
        {
            get { return _sourceFile; }
            set { 
                    _sourceFile = value;
                    // Re-checks readiness, so setting the second of the two paths is what lets
                    // UnZip run.
                    Check();
                }
        }

        public      string DestinationDir
        {
            get { return _destinationDir; }
            set {
                    _destinationDir = value;
                    Check();
                }
        }
		
		public		bool	Ready
		{
			get { return _ready; }
		}

        /* Methods ***********************************************/


        public bool UnZip()
        {
            // Returns false without touching the disk when not ready or when the source file does
            // not exist; the destination folder is created only after the source has been
            // confirmed.
            if(_ready == true)
            {
                if(ExistSourceFile(_sourceFile) == true)
                {
                    // try to create dest folder
                    if(ExistDstFolder(_destinationDir) == false)
                        CreateDstFolder(_destinationDir);

                    try
                    {
                        // Entries are read in archive order; GetNextEntry positions the stream at
                        // the start of each entry's data and returns null after the last one.
                        using(ZipInputStream input = new ZipInputStream(File.OpenRead(_sourceFile)))
                        {
                            // One 2048-byte buffer is reused for every entry; size is overwritten
                            // by each Read.
                            int			size    = 2048;
                            byte[]	data    = new byte[2048];
                            ZipEntry	entry   = null; 
                            string		dir;

                            while((entry = input.GetNextEntry()) != null)
                            {
                                // Entry names that resolve outside the destination directory come
                                // back as null and are skipped without writing anything.
                                string target = GetEntryPath(entry.Name);
                                if(target == null)
                                    continue;

                                // Directory part of the raw entry name: 'docs/a.xml' gives 'docs',
                                // while a name with no folder gives an empty string and no
                                // directory is created.
                                dir = Path.GetDirectoryName(entry.Name);
                                // create directories
                                if(dir.Length > 0)
                                {
                                    // Creates the folder of the resolved target rather than the
                                    // raw name, so it lies under the destination; CreateDirectory
                                    // also creates missing parents and does nothing if the folder
                                    // already exists.
                                    DirectoryInfo dinfo = Directory.CreateDirectory(Path.GetDirectoryName(target));
                                }

                                // write files if file has a filename
                                if(Path.GetFileName(entry.Name) != string.Empty)
                                {
                                    // Names ending in a separator, such as 'docs/', have an empty
                                    // file name and count as directory entries only; a file entry
                                    // creates its target or overwrites an existing one.
                                    using(FileStream output = File.Create(target))
                                    {
                                        while(true)
                                        {
                                            // Copies the current entry until Read returns 0, which
                                            // marks the end of that entry, not the end of the
                                            // archive.
                                            size	=	input.Read(data, 0, data.Length);
                                            if(size > 0)
                                                output.Write(data, 0, size);
                                            else
                                                break;
                                        }
                                    } // using(FileStream output...)
                                }
                            } // while((entry ...
                            // Returns true only after every entry has been processed; an exception
                            // on any entry is logged and makes the whole result false, while files
                            // already written stay in place.
                            return true;
                        }// using
                    }
                    catch(Exception ex)
                    {
                        Logging.Log(this, "Failed to unzip File", 
                                    ex.ToString(), LoggingType.Error);
                        return false;
                    }
                }
                else
                    return false;
            }
            else
                return false;
        }

        /// <summary>
        /// Resolves an entry name to an absolute path under the destination, or returns null when
        /// it would land outside it. The base gets a trailing separator so that C:\out does not
        /// accept C:\outside\x. Example: destination C:\out with entry ..\x.txt resolves to
        /// C:\x.txt, which does not start with C:\out\, so null is returned; sub/a.txt gives
        /// C:\out\sub\a.txt.
        /// </summary>
        private string GetEntryPath(string entryName)
        {
            string baseDir = Path.GetFullPath(_destinationDir);
            if(!baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()))
                baseDir += Path.DirectorySeparatorChar;

            // Backslashes become forward slashes so that names stored with either separator
            // combine as path segments; GetFullPath then collapses '.' and '..'.
            string target = Path.GetFullPath(Path.Combine(baseDir, entryName.Replace(@"\", @"/")));
            // The second test admits the destination directory itself, whose full path lacks the
            // trailing separator that baseDir has; both tests ignore case.
            if(!target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) &&
               !string.Equals(target + Path.DirectorySeparatorChar, baseDir, StringComparison.OrdinalIgnoreCase))
                return null;

            return target;
        }

        /// <summary>
        /// Called by both path setters; marks the instance ready once both strings are non-empty.
        /// </summary>
        private void Check()
        {
            if(_sourceFile.Length > 0)
                if(_destinationDir.Length > 0)
                    _ready = true;
        }

        /// <summary>
        /// An empty path gives false without touching the file system.
        /// </summary>
        private bool ExistSourceFile(string sf)
        {
            if(sf.Length > 0)
            {
                FileInfo info = new FileInfo(sf);
                if(info.Exists == true)
                    return true;
                else // file does not exist
                    return false;
            }
            else
                return false;
        }

        private bool ExistDstFolder(string df)
        {
            if(df.Length > 0)
            {
                DirectoryInfo dinfo = new DirectoryInfo(df);
                if(dinfo.Exists == true)
                    return true;
                else
                    return false;
            }
            else
                return false;
        }

        /// <summary>
        /// Creates the folder along with any missing parents; an empty path returns false and
        /// creates nothing.
        /// </summary>
        private bool CreateDstFolder(string d)
        {
            if(d.Length > 0)
            {
                DirectoryInfo info = new DirectoryInfo(d);
                info.Create();
                return true;
            }
            else
                return false;
        }
    }

    /// <summary>
    /// Contains the information for the producer catalog designer and the path
    /// to the media file.
    /// </summary>
    internal class ProducerCatalogDesignerInfo
    {
        private string      _name		        = string.Empty;
        private string      _mediaPath	        = string.Empty;
        /// <summary>
        /// Set to Media for entries built by GetDocNames and to Pattern for entries built by
        /// GetDocNamesPath.
        /// </summary>
        private ProducerCatalogDesignerType _catalogType;

        public	ProducerCatalogDesignerInfo()
        {
        }

        /*
        //
        // properties
        //
        */
        public string Name
        {
            get {return _name;}
            set {_name = value;}
        }

        public string  MediaPath
        {
            get {return _mediaPath;}
            set {_mediaPath = value;}
        }

        public ProducerCatalogDesignerType CatalogType
        {
            get {return _catalogType;}
            set {_catalogType = value;}
        }
    }

    /// <summary>
    /// Contains all open producer catalog designer documents
    /// </summary>
    internal class ProducerCatalogDesignerDocuments
    {
        /// <summary>
        /// True once a temporary directory has been given; while it is false every XML read is
        /// skipped and the methods return empty lists.
        /// </summary>
        private bool            _directoryExists    = false;

        /// <summary>
        /// Name of the XML file that GetDocNames and GetDocNamesPath read from _tmpDir.
        /// </summary>
        private string          _docId              = "A::ProducerCatalogDesignerDocument.xml";
        private string          _tmpDir             = string.Empty;
        /// <summary>
        /// Attribute on each selected SelDoc element; its value becomes the Name of a
        /// ProducerCatalogDesignerInfo.
        /// </summary>
        private string          _attributePath      = "Langkey";
        private string          _nodePath           = "cycat/producercatalogdesigner/SelDoc";
        private string          _nodePath3          = "SelDoc[../@Langkey=";

        private	ArrayList	_docNameList		= null;
        private	ArrayList	_mediaList			= null;
        private	ArrayList	_selectMediaList	= null;

        /// <summary>
        /// Cache flags for the three list methods; nothing in this class resets them, so later
        /// calls return the stored list even after TmpDir changes.
        /// </summary>
        private bool		_getDocNamesDone	= false;
        private bool		_getMediaDone		= false;
        private bool		_getSelMediaDone	= false;

        public ProducerCatalogDesignerDocuments()
        {
        }

        public ProducerCatalogDesignerDocuments(string tmpDir)
        {
            // An empty string leaves the instance not ready, while the TmpDir setter marks it
            // ready for any value.
            if(tmpDir != string.Empty)
            {
                _tmpDir = tmpDir;
                _directoryExists = true;
            }
        }

        /*
        //
        // properties
        //
        */
        /// <summary>
        /// Check if _tmpDir is empty or not.
        /// </summary>
        public bool Ready
        {
            get {return _directoryExists;}
        }

        /// <summary>
        /// Get the file name for the producer catalog designer information
        /// </summary>
        public string XmlFileName
        {
            get {return _docId;}
        }

        /// <summary>
        /// Get/Set the temorary directory path
        /// </summary>
        public string TmpDir
        {
            get { return _tmpDir; }
            set 
            {
                _tmpDir = value;
                _directoryExists = true;
            }
        }

        /*
        //
        // methods
        //
        */

        /*****************************************************
        * Name     : GetSelectMediaList
        * 
        * Purpose  : Get the Name and Path to all selected media files
        * 
        * Params   : none
        * 
        *****************************************************/
        /// <summary>
        /// Returns an ArrayList with all selected media for the producer catalog.
        /// </summary>
        /// <returns>All selected media</returns>
        public ArrayList GetSelectMediaList()
        {
            // For each media entry, its Name is passed as the mediaPath of
            // GetProducerDocNamesPath; matches are appended in order, and an item already in the
            // list is skipped.
            if(_getSelMediaDone == true)
            {
                return _selectMediaList;
            }

            ArrayList returnList = new ArrayList();

            foreach(ProducerCatalogDesignerInfo media in GetMediaList())
            {
                foreach(ProducerCatalogDesignerInfo selectMedia in GetProducerDocNamesPath(media.Name))
                {
                    if(returnList.Contains(selectMedia) == false)
                        returnList.Add(selectMedia);
                }
            }

            _getSelMediaDone = true;
            _selectMediaList = returnList;
            
            return returnList;
        }

        /// <summary>
        /// Gets an ArrayList with all selected Designer document 
        /// names for a given path.
        /// </summary>
        /// <param name="mediaPath">Media path from wich the first 
        /// selected Names shuld be returned.
        /// </param>
        /// <returns>Returns an ArrayList with all selected Designer document names for a given path.
        /// </returns>
        public ArrayList GetDocNamesPath(string mediaPath)
        {
            // Not cached: every call builds the query again and re-reads the XML file.
            ArrayList returnList    = new ArrayList();

            // Builds one XPath expression from three fragments, with mediaPath inserted as an
            // XPath string literal.
            string path     = @"SelDoc[../@Langkey='DocName' and @xml:lang = '//@CurrentCulture[../../../../@procatdesigner = " + @"""" + @"true" + @"""]' and ../../@Type ='" + @"medias";
            string path2	= @"' and SelDoc[../@Langkey='MediaPath' and @xml:lang = '//@CurrentCulture[../../../../@procatdesigner = " + @"""" + @"true" + @"""]' =";
            string path3	= @"]]";

            // The media path is quoted by XPathLiteral before the closing ]] is appended; for
            // example O'Brien is inserted as "O'Brien".
            string selectPath = path + path2 + XPathLiteral(mediaPath) + path3;

            if(_directoryExists == true)
            {
                try
                {
                    // The file is opened on each call. A missing file or a failed query is logged,
                    // and the method returns whatever was collected up to that point, which is an
                    // empty list if the failure came before iteration.
                    XPathDocument		doc = new XPathDocument(Path.Combine(_tmpDir, _docId));
                    XPathNodeIterator	selList = doc.CreateNavigator().Select(selectPath);

                    while(selList.MoveNext())
                    {
                        string name = string.Empty;

                        // get attribute name
                        name = selList.Current.GetAttribute(_attributePath, "");
                        // get name value
                        XPathNodeIterator selChildList = selList.Current.Select(_nodePath3 + "'Name' and @xml:lang = '" + Application.CurrentCulture.Name + "']");
                        // Only nodes that have a child Name entry for Application.CurrentCulture
                        // produce a result; all others are skipped.
                        if(selChildList.MoveNext())
                        {
                            string      mediaValue = selChildList.Current.Value;
                            ProducerCatalogDesignerInfo info = new ProducerCatalogDesignerInfo();
                            info.Name     = name;
                            info.MediaPath= mediaValue;
                            info.CatalogType = ProducerCatalogDesignerType.Pattern;
                            returnList.Add(info);
                        }
                    }
                    return returnList;
                }
                catch(Exception ex)
                {
                    Logging.Log(this, "Failed to load producer catalog document", 
                                ex.ToString(), LoggingType.Error);
                    return returnList;
                }
            }
            else
                return returnList;
        }

        /// <summary>
        /// XPath 1.0 string literals have no escape character, so the value is wrapped in whichever
        /// quote it does not contain, or split with concat when it contains both. Examples: abc
        /// gives 'abc'; O'Brien gives "O'Brien"; a'b"c gives concat('a',"'",'b"c'). Null is treated
        /// as empty and gives ''.
        /// </summary>
        private static string XPathLiteral(string value)
        {
            if(value == null)
                value = string.Empty;
            if(value.IndexOf('\'') < 0)
                return "'" + value + "'";
            if(value.IndexOf('"') < 0)
                return "\"" + value + "\"";
            return "concat('" + value.Replace("'", "',\"'\",'") + "')";
        }

        /// <summary>
        /// Gets all selected designer documents for a given path that
        /// belong to a producer of the database.
        /// </summary>
        /// <param name="mediaPath">Media path from wich the selected Names shuld be returned.</param>
        /// <returns>The selected designer documents of known producers.</returns>
        public ArrayList GetProducerDocNamesPath(string mediaPath)
        {
            ArrayList docList       = new ArrayList();
            ArrayList producerList  = new ArrayList();
            ArrayList returnList    = new ArrayList();

            // Each call opens a new AccessProvider on GlobalConfig.DatabasePath and reads all
            // producer nodes, even when docList is empty.
            docList = GetDocNamesPath(mediaPath);
            AccessProvider producerDb = new AccessProvider(GlobalConfig.DatabasePath);
            producerList = producerDb.GetProducerNodes();

            if(docList.Count > 0)
            {
                foreach(ProducerCatalogDesignerInfo info in docList)
                {
                    if(producerList.Count > 0)
                    {
                        foreach(CatalogTreeNodeProducerInfo producer in producerList)
                        {
                            // An entry is kept when at least one producer accepts its Name.
                            // Contains stops it from being added again for each further matching
                            // producer, and it compares references because
                            // ProducerCatalogDesignerInfo does not override Equals.
                            if(producerDb.CheckNodeForFilter(producer, info.Name) && returnList.Contains(info) == false)
                                returnList.Add(info);
                        }
                    }
                }
            }
            return returnList;
        }

        /// <summary>
        /// Returns the documents that belong to a producer of the database.
        /// </summary>
        /// <returns></returns>
        public ArrayList GetMediaList()
        {
            // Cached after the first call, including an empty list produced by a failed read or by
            // a missing directory.
            if(_getMediaDone == true)
            {
                return _mediaList;
            }

            ArrayList docList       = new ArrayList();
            ArrayList returnList    = new ArrayList();
            ArrayList producerList  = new ArrayList();

            if(_directoryExists == true)
            {
                try
                {
                    // The database query and the XML read both sit inside the try, so any failure
                    // is logged and leaves returnList with the entries collected before it.
                    AccessProvider producerDb = new AccessProvider(GlobalConfig.DatabasePath);
                    producerList = producerDb.GetProducerNodes();
                    docList = GetDocNames();

                    if(docList.Count > 0)
                    {
                        foreach(ProducerCatalogDesignerInfo info in docList)
                        {
                            if(producerList.Count > 0)
                            {
                                foreach(CatalogTreeNodeProducerInfo producer in producerList)
                                {
                                    // Applies the same producer filter as GetProducerDocNamesPath,
                                    // here to the Media entries from GetDocNames.
                                    if(producerDb.CheckNodeForFilter(producer, info.Name))
                                    {
                                        if(returnList.Contains(info) == false)
                                            returnList.Add(info);
                                    }
                                }
                            }
                        }
                    }
                }
                catch(Exception ex)
                {
                    Logging.Log(this, "Failed to load producer catalog document", 
                                ex.ToString(), LoggingType.Error);
                }
            }
            _getMediaDone = true;
            _mediaList = returnList;

            return returnList;
        }

        /// <summary>
        /// Returns documents that are not pre defined. Those 
        /// are created by the user with producer catalog designer.
        /// </summary>
        /// <returns></returns>
        public ArrayList GetDocNames()
        {
            // return 
            //      _docNameList when _getDocNamesDone == true
            if(_getDocNamesDone == true)
            {
                return _docNameList;
            }

            ArrayList returnList = new ArrayList();

            if(_directoryExists == true)
            {
                try
                {
                    XPathDocument		doc = new XPathDocument(Path.Combine(_tmpDir, _docId));
                    // Selects SelDoc elements under cycat/producercatalogdesigner, starting from
                    // the document root; the Langkey attribute of each one becomes the entry Name.
                    XPathNodeIterator	langList = doc.CreateNavigator().Select(_nodePath);

                    while(langList.MoveNext())
                    {
                        string name = string.Empty;
                        string path = string.Empty;
                        // get attribute name
                        name = langList.Current.GetAttribute(_attributePath, "");

                        // get name value
                        XPathNodeIterator selChildList = langList.Current.Select(_nodePath3 + "'Name' and @xml:lang = '" + Application.CurrentCulture.Name + "']");
                        // The child Name entry must match Application.CurrentCulture.Name exactly,
                        // for example 'de-DE'; entries with no Name for the current culture are
                        // left out.
                        if(selChildList.MoveNext())
                        {
                            // Path is the text of the matched Name node.
                            path = selChildList.Current.Value;
                            ProducerCatalogDesignerInfo info = new ProducerCatalogDesignerInfo();
                            info.Name = name;
                            info.MediaPath = path;
                            info.CatalogType = ProducerCatalogDesignerType.Media;
                            returnList.Add(info);
                        }
                    }
                }
                catch(Exception ex)
                {
                    Logging.Log(this, "Failed to load producer catalog document", 
                                ex.ToString(), LoggingType.Error);
                }
            }
            // The flag and the list are stored even when the read failed, so a later call does not
            // retry.
            _getDocNamesDone = true;
            _docNameList = returnList;

            return returnList;
        }
    }
}
