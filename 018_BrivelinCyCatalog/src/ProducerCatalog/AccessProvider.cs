/*
 * Scans a catalog root folder for producer subfolders and turns their XML files into nodes for a
 * Windows Forms tree view. It also reads and writes a roster of selected producers and a company
 * file in each producer folder. GetProducerNodes keeps each subfolder that holds the part file,
 * the assembly file and the drawing folder. Its node list feeds FillTreeView, GetNodeList and both
 * GetProducerNodesByFilter overloads. FillSingleNode and the GetProductNodes overloads run XPath
 * queries on a producer's assembly file and build nodes through GetCategoryNode and
 * GetProductNode; GetProductNode also loads PDF data and company details. The only instance state
 * is the catalog path and a flag recording that it was set, so the producer scan and GetNodeList
 * return empty lists until a non-empty path has been given.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Xml;
using System.Xml.XPath;
using System.Windows.Forms;
using Brivelin.CyGUI.Controls.CatalogTreeView;
using Brivelin.CyCatalog.ProducerCatalog;
using Brivelin.CyCatalog;
using Brivelin.PrilaZo;
using A;

namespace Brivelin.CyCatalog.ProducerCatalog
{
	/// <summary>
	/// This class is the Access Provider that connects the CyCatalog
	/// to the file system, where the DBs are
	/// </summary>
	internal class AccessProvider
	{
		#region Catalog Constants

		#region Private File and Directory names

		// Filenames and Directory names are Constants cause they are part of the DB organisation
		// and not user defined. We have a fixed name for the files and directories in the DB
        private readonly string m_AssemblyFile = CP.L(16469);
        /// <summary>
        /// Every producer folder must contain this file. CheckNodeForFilter(node, filter) queries
        /// it with the name filter.
        /// </summary>
        private readonly string m_PartFile = CP.L(16440);
        /// <summary>
        /// When this file exists, its full path becomes PathToHTMLInfo of the producer node. A
        /// folder without it still counts as a producer.
        /// </summary>
        private readonly string m_HelpFile = CP.L(16490);
        /// <summary>
        /// This folder must exist directly inside a producer folder for that folder to be accepted.
        /// </summary>
        private readonly string m_DrawingDir = CP.L(16524);
        /// <summary>
        /// This folder is looked for inside the drawing folder, not directly inside the producer
        /// folder. When it exists, it becomes PreviewImagePath.
        /// </summary>
        private readonly string m_PreviewDir = CP.L(16507);
        /// <summary>
        /// The GetProductNodes overload for a producer node selects this expression to list the
        /// entries at the top of the assembly file.
        /// </summary>
        private readonly string m_DirecotoryElement = CP.L(16535);
        #endregion
		#region Private XPath Expression
		// Expressions that aren't defined in the DB
        private readonly string m_DirerctoryCategoryElements = CP.L(17382);
        /// <summary>
        /// Template whose CP.L(15695) placeholder is replaced by a product node's AssemblyDBID,
        /// selecting the entries below that product.
        /// </summary>
        private readonly string m_DirecotoryProductElement = CP.L(17441);
        /// <summary>
        /// FillTreeView replaces the CP.L(15695) placeholder with the filter ID when the filter has
        /// no search text.
        /// </summary>
        private readonly string m_FilterCategory = CP.L(16959);
        /// <summary>
        /// Template with two placeholders: CP.L(15695) takes a category entry's DB id and
        /// CP.L(15698) takes the filter ID. The query runs relative to the entry being tested.
        /// </summary>
        private readonly string m_FilterCategoryAndSearchstring = CP.L(16598);
        /// <summary>
        /// FillTreeView fills this template with the filter ID at CP.L(15695) and the lower-cased
        /// search text at CP.L(15698).
        /// </summary>
        private readonly string m_FilterCategoryAndSearchstringCaseNeutral = CP.L(17076);
        /// <summary>
        /// Same two placeholders as the category template, but used when a product entry is tested
        /// against a category filter.
        /// </summary>
        private readonly string m_FilterProductCategory = CP.L(17484);
        /// <summary>
        /// The raw filter text, not lower-cased, replaces CP.L(15695) before the template is run
        /// against a producer's part file.
        /// </summary>
        private readonly string m_FilterName = CP.L(17581);
        /// <summary>
        /// Used for Textphrase filters; FillTreeView lower-cases the search text before it replaces
        /// CP.L(15695).
        /// </summary>
        private readonly string m_FilterNameCaseNeutral = CP.L(16711);
        #endregion
		#region Private Element and Attribute Names
		// All element and attribute names 
        private readonly string m_NameAttribute = CP.L(17738);
        /// <summary>
        /// The local name of each selected entry is compared with this value and the next one.
        /// Entries matching neither are skipped everywhere.
        /// </summary>
        private readonly string m_CategoryString = CP.L(17671);
        /// <summary>
        /// Entries whose local name equals this value are turned into product nodes by
        /// GetProductNode.
        /// </summary>
        private readonly string m_ProductString = CP.L(17704);
        /// <summary>
        /// Holds a drawing path relative to the producer folder. GetProductNode replaces separators
        /// in it before combining it with the root.
        /// </summary>
        private readonly string m_ProductDrawingAttribute = CP.L(17652);
        /// <summary>
        /// Compared with the filter ID by substring containment, so an ID of "12" also matches a
        /// link value "112".
        /// </summary>
        private readonly string m_LinkAttribute = CP.L(17721);
        /// <summary>
        /// Read into CategoryDBID or AssemblyDBID. It is also substituted into the filter templates
        /// when an entry is tested against a category.
        /// </summary>
        private readonly string m_ProductDBIDAttribute = CP.L(17747);
        #endregion
		#endregion // Catalog Constants

		/// <summary>
		/// Set only together with a non-empty path and never cleared. The producer scan and
		/// GetNodeList do nothing while it is false.
		/// </summary>
		private bool m_PathSet;
        /// <summary>
        /// Starts empty, so an instance made with the parameterless constructor finds no producers
        /// until CatalogPath is set.
        /// </summary>
        private string m_CatalogPath = string.Empty;

		#region Constructor
		/// <summary>
		/// Constructor for catalog Access Provider
		/// </summary>
		public AccessProvider()
		{
		}
		/// <summary>
		/// Constructor with the path to DBs as a Parameter
		/// </summary>
		/// <param name="_catalogpath">The path to the DBs as a string</param>
		public AccessProvider(string _catalogpath)
		{
			// Only the empty string is rejected. Any other value, null included, is stored and
			// marks the path as set.
			if (_catalogpath != string.Empty)
			{
				this.m_CatalogPath = _catalogpath;
				this.m_PathSet = true;
			}
		}
		#endregion // Constructor

		#region Accessor
		/// <summary>
		/// Gets or sets the path to DBs as string
		/// </summary>
		public string CatalogPath
		{
			// Returns the stored path, which is still empty when no valid path has been assigned.
			get { return this.m_CatalogPath; }
			set
			{
				// Assigning an empty string is ignored, so a previously set path stays in place
				// rather than being cleared.
				if (value != string.Empty)
				{
					this.m_CatalogPath = value;
					this.m_PathSet = true;
				}
			}
		}
		#endregion // Accessor

		#region TreeView filling
		/// <summary>
		/// Gets the complete DB structure in relation to the filter
		/// </summary>
		/// <param name="_Filter">The active Filter</param>
		/// <returns>The root node for the active Filter</returns>
		public TreeNode FillTreeView(ProducerCatalogFilterProduct _Filter, bool _WithUserFilter)
		{
			// The returned root is an unlabelled node whose children are the producers that
			// produced at least one entry. A null filter leaves it empty.
			TreeNode treeNode = new TreeNode();
			// For filter types other than Textphrase and Category, this empty string is passed
			// unchanged to FillSingleNode as the query.
			string text = string.Empty;
			if (_Filter != null)
			{
				if (_Filter.Type == CatalogFilterEnum.Textphrase)
				{
					// The text is lower-cased so that it lines up with the case-neutral
					// expression; a search for "Valve" is substituted as "valve".
					string text2 = _Filter.SearchString.ToLower();
					text = this.m_FilterNameCaseNeutral.Replace(CP.L(15695), text2);
				}
                else if (_Filter.Type == CatalogFilterEnum.Category)
				{
					// This category-only query is used when the filter carries no search text.
					text = this.m_FilterCategory.Replace(CP.L(15695), _Filter.ID);
					// With search text present, the category-only query is replaced by the
					// combined template: the ID fills CP.L(15695) and the lower-cased text fills
					// CP.L(15698).
					if (_Filter.SearchString.Length > 0)
					{
						string text2 = _Filter.SearchString.ToLower();
						text = this.m_FilterCategoryAndSearchstringCaseNeutral.Replace(CP.L(15695), _Filter.ID).Replace(CP.L(15698), text2);
					}
				}
				// Every producer in the filter's own list is queried against its own assembly file
				// with the same query string.
				IEnumerator enumerator = _Filter.ProducerList.GetEnumerator();
				while (enumerator.MoveNext())
				{
					object current = enumerator.Current;
					TreeNode treeNode2 = this.FillSingleNode(current as CatalogTreeNodeProducerInfo, text);
					// A producer whose query matched nothing, or failed, has no children and is
					// left out of the tree.
					if (treeNode2.Nodes.Count > 0)
					{
						treeNode.Nodes.Add(treeNode2);
					}
				}
			}
			return treeNode;
		}
		/// <summary>
		/// Creates a tree node and fills it for a specified producer
		/// </summary>
		/// <param name="_PNode">The producer catalog node</param>
		/// <param name="_FilterString">the filter as a query string</param>
		/// <returns>The node filled with catalog content</returns>
        private TreeNode FillSingleNode(CatalogTreeNodeProducerInfo _PNode, string _FilterString)
		{
            // The producer node gets image index 1 for both states, and its Tag carries the
            // producer info object, including its root directory.
            TreeNode treeNode = new TreeNode(_PNode.PreviewDescription);
			treeNode.ImageIndex = 1;
			treeNode.SelectedImageIndex = treeNode.ImageIndex;
			treeNode.Tag = _PNode;

			// Errors while loading or querying the file are logged. The node is returned with
			// whatever children were added before the failure.
			try
			{
                string path = Path.Combine(_PNode.RootDirectory, this.m_AssemblyFile);
				XPathDocument xPathDocument = new XPathDocument(path);
				XPathNavigator xPathNavigator = xPathDocument.CreateNavigator();
				// The selection can mix category and product entries; each one is routed by its
				// local name below.
				XPathNodeIterator xPathNodeIterator = xPathNavigator.Select(_FilterString);
				while (xPathNodeIterator.MoveNext())
				{
                    CatalogTreeNode catalogTreeNode = null;
					// Category entries get image index 0; product entries below get image index 4.
					if (xPathNodeIterator.Current.LocalName.Equals(this.m_CategoryString))
                    {
						catalogTreeNode = this.GetCategoryNode(xPathNodeIterator, _PNode.RootDirectory);
						if (catalogTreeNode != null)
						{
							TreeNode treeNode2 = new TreeNode(catalogTreeNode.PreviewDescription);
							treeNode2.Tag = catalogTreeNode;
							treeNode.Nodes.Add(treeNode2);
							treeNode2.ImageIndex = 0;
							treeNode2.SelectedImageIndex = 0;
						}
                    }
					else if (xPathNodeIterator.Current.LocalName.Equals(this.m_ProductString))
                    {
					    // GetProductNode also reads the company file and any PDF file for this
					    // entry while the tree is being built.
					    catalogTreeNode = this.GetProductNode(xPathNodeIterator, _PNode.RootDirectory);
						if (catalogTreeNode != null)
						{
							TreeNode treeNode3 = new TreeNode(catalogTreeNode.PreviewDescription);
							treeNode3.Tag = catalogTreeNode;
							treeNode3.ImageIndex = 4;
							treeNode3.SelectedImageIndex = 4;
							treeNode.Nodes.Add(treeNode3);
						}
                    }
				}
			}
			catch (Exception ex)
			{
                Logging.Log(this, CP.L(15701), ex.ToString(), LoggingType.Error);
			}

			return treeNode;
		}
		#endregion // TreeView filling

		#region Get category nodes for user search

        /// <summary>
        /// Returns the producers whose part file matches the name filter. The list is empty when
        /// the filter is null or empty or when no catalog path is set.
        /// </summary>
        public ArrayList GetNodeList(string _Filter, ArrayList _CategoryNodes)
		{
            ArrayList arrayList = new ArrayList();
			if (_Filter != null)
			{
				if (this.m_PathSet)
				{
					if (_Filter.Length > 0)
					{
						// Without a supplied list, all valid producer folders are scanned with no
						// roster check. A supplied list is cast entry by entry, so every entry
						// must be a CatalogTreeNodeProducerInfo.
						if (_CategoryNodes == null)
							_CategoryNodes = this.GetProducerNodes();

                        IEnumerator enumerator = _CategoryNodes.GetEnumerator();
						while (enumerator.MoveNext())
						{
                            CatalogTreeNodeProducerInfo _Node = (CatalogTreeNodeProducerInfo) enumerator.Current;
                            // Each candidate's part file is opened and parsed again for every
                            // call.
                            if (this.CheckNodeForFilter(_Node, _Filter))
							{
								arrayList.Add(_Node);
							}
						}
					}
				}
			}
			return arrayList;
		}
        /// <summary>
        /// Splices the filter text unchanged into the name template and reports whether the query
        /// on the node's part file selects at least one node. A null node gives false, and so does
        /// any exception, which is logged.
        /// </summary>
        public bool CheckNodeForFilter(CatalogTreeNodeProducerInfo _Node, string _Filter)
		{
			bool result = false;
            if (_Node != (CatalogTreeNodeProducerInfo) null)
			{
				try
				{
                    // The part file is looked for directly inside the producer's root directory.
                    string path = Path.Combine(_Node.RootDirectory, this.m_PartFile);
					XPathDocument xPathDocument = new XPathDocument(path);
					if (xPathDocument.CreateNavigator().Select(this.m_FilterName.Replace(CP.L(15695), _Filter)).Count > 0)
						result = true;
					else
						result = false;
				}
				catch (Exception ex)
				{
                    Logging.Log(this, CP.L(15762), ex.ToString(), LoggingType.Error);
					result = false;
				}
			}
			return result;
		}
		#endregion // Get category nodes();

		#region Get ProducerNodes
		/// <summary>
		/// Gets all Producer Nodes without filter
		/// </summary>
		/// <returns>An arraylist with all producer nodes</returns>
		public ArrayList GetProducerNodes()
		{
			// Passing false skips the roster check, so every valid producer folder is returned.
			return this.GetProducerNodes(false);
		}
		/// <summary>
        /// Gets the producer node for a specified producer nodes with or without filter
		/// </summary>
		/// <param name="_FilterOff">True if there is a filter switch on</param>
		/// <returns>An Arraylist with producer nodes</returns>
		public ArrayList GetProducerNodes(bool _FilterOff)
		{
			// Without a set catalog path, the empty list is returned without sorting or logging.
			ArrayList arrayList = new ArrayList();
			if (this.m_PathSet)
			{
				try
				{
					// A missing root folder also yields an empty list, without a log entry.
					if (Directory.Exists(this.m_CatalogPath))
					{
						// Only direct subfolders of the catalog root are candidates; deeper
						// folders are not visited.
						string[] directories = Directory.GetDirectories(this.m_CatalogPath);
						if (directories.Length > 0)
						{
							for (int i = 0; i < directories.Length; i++)
							{
								string text = directories[i];
								DirectoryInfo directoryInfo = new DirectoryInfo(text);
								if (directoryInfo.Exists)
								{
									// A folder counts as a producer only when the part file, the
									// assembly file and the drawing folder all exist. The help
									// file and the preview folder are optional extras.
									FileInfo fileInfo = new FileInfo(Path.Combine(text, this.m_PartFile));
									FileInfo fileInfo2 = new FileInfo(Path.Combine(text, this.m_AssemblyFile));
									FileInfo fileInfo3 = new FileInfo(Path.Combine(text, this.m_HelpFile));
									FileInfo fileInfo4 = new FileInfo(Path.Combine(text, this.m_HelpFile));
									DirectoryInfo directoryInfo2 = new DirectoryInfo(Path.Combine(text, this.m_DrawingDir));
									DirectoryInfo directoryInfo3 = new DirectoryInfo(Path.Combine(Path.Combine(text, this.m_DrawingDir), this.m_PreviewDir));
									if (fileInfo.Exists)
									{
										if (fileInfo2.Exists)
										{
											if (directoryInfo2.Exists)
											{
                                                CatalogTreeNodeProducerInfo _Node = new CatalogTreeNodeProducerInfo();
												// The folder name becomes the label and the full
												// path becomes the root. A subfolder named
												// ProducerA, for example, is shown as "ProducerA".
												_Node.PreviewDescription = directoryInfo.Name;
												_Node.RootDirectory = directoryInfo.FullName;
												if (fileInfo4.Exists)
													_Node.PathToHTMLInfo = fileInfo4.FullName;
												if (directoryInfo3.Exists)
													_Node.PreviewImagePath = directoryInfo3.FullName;
												// When true, producers whose folder name is not
												// listed in the roster are skipped. With no roster
												// file, every producer passes.
												if (_FilterOff)
												{
													if (!this.CheckNodeForFilter(Path.GetFileName(_Node.RootDirectory)))
														continue;
												}
												int num = arrayList.Add(_Node);
											}
										}
									}
								}
							}
						}
					}
				}
				catch (Exception ex)
				{
                    // An exception ends the scan. Producers collected before it are kept and still
                    // sorted below.
                    Logging.Log(this, CP.L(15809), ex.ToString(), LoggingType.Error);
				}
				// The sort with CatalogTreeNodeSorter runs on every path through the set-path
				// branch, including after a logged failure.
				arrayList.Sort(new CatalogTreeNodeSorter());
			}
			return arrayList;
		}
		/// <summary>
		/// Checks if the specified producer is in the Roster
		/// </summary>
		/// <param name="_Producer">The directory name of the producer</param>
		/// <returns>True if the producer is in the roster or no roster exists</returns>
		private bool CheckNodeForFilter(string _Producer)
		{
			new ArrayList();
            // When there is no roster file, nothing is restricted and every producer passes.
            if (!File.Exists(Path.Combine(GlobalConfig.DatabasePath, CP.L(15850))))
			{
				return true;
			}

            // The roster file is parsed again on every call, so a filtered scan reads it once per
            // accepted folder.
            XPathDocument xPathDocument = new XPathDocument(Path.Combine(GlobalConfig.DatabasePath, CP.L(15850)));	
			XPathNavigator xPathNavigator = xPathDocument.CreateNavigator();
            // The results of both moves are not checked. When a move fails, the navigator stays
            // where it was and the attribute lookup below runs on that node.
            bool flag = xPathNavigator.MoveToChild(CP.L(15895), "");
			bool flag2 = xPathNavigator.MoveToFirstChild();
            // The first child is tested here because the loop below visits only the siblings after
            // it. The comparison is exact and case-sensitive.
            if (xPathNavigator.GetAttribute(CP.L(14826), "") == _Producer)
			{
				return true;
			}
			// Siblings are compared in document order, and the first match returns true.
			while (xPathNavigator.MoveToNext())
			{
                if (xPathNavigator.GetAttribute(CP.L(14826), "") == _Producer)
				{
					return true;
				}
			}
			return false;
		}
		#endregion // Get ProducerNodes


        #region Get GET_NODES

        #region Get Product nodes for Producer Node
        /// <summary>
		/// Gets all Product nodes in relation to the filter
		/// </summary>
        /// <param name="_Node">A Producer Node</param>
		/// <param name="_Filter">The active filter</param>
		/// <returns>An arraylist with all product nodes</returns>
        public ArrayList GetProductNodes(CatalogTreeNodeProducerInfo _Node, ProducerCatalogFilterProduct _Filter)
        {
            ArrayList arrayList = new ArrayList();
            // Records only whether a filter object was given; the filter's fields are examined per
            // entry below.
            bool flag = false;
            if (_Node != (CatalogTreeNodeProducerInfo)null)
            {
                if (_Filter != null)
                {
                    flag = true;
                }
                try
                {
                    string path = Path.Combine(_Node.RootDirectory, this.m_AssemblyFile);
                    XPathDocument xPathDocument = new XPathDocument(path);
                    // Selects the entries at the top of the producer's assembly file through
                    // m_DirecotoryElement.
                    XPathNodeIterator xPathNodeIterator = xPathDocument.CreateNavigator().Select(this.m_DirecotoryElement);
                    while (xPathNodeIterator.MoveNext())
                    {
                        CatalogTreeNode catalogTreeNode = null;
                        if (xPathNodeIterator.Current.LocalName.Equals(this.m_ProductString))
                        {
                            if (flag)
                            {
                                // A filter with an empty ID admits every product at this stage.
                                // With a non-empty ID, only Category filters can admit an entry;
                                // for other types the node stays null and the entry is dropped.
                                if (_Filter.ID.Length > 0)
                                {
                                    if (_Filter.Type == CatalogFilterEnum.Category)
                                    {
                                        // First test: the link attribute contains the filter ID as
                                        // a substring.
                                        if (xPathNodeIterator.Current.GetAttribute(this.m_LinkAttribute, "").Contains(_Filter.ID))
                                        {
                                            catalogTreeNode = GetProductNode(xPathNodeIterator, _Node.RootDirectory);
                                        }
                                        else
                                        {
                                            // Second test: the product template is filled with the
                                            // entry's DB id and the filter ID and run relative to
                                            // this entry. Any hit admits the product.
                                            XPathNavigator nav = xPathNodeIterator.Current;
                                            string xpath = this.m_FilterProductCategory;
                                            xpath = xpath.Replace(CP.L(15695), xPathNodeIterator.Current.GetAttribute(this.m_ProductDBIDAttribute, ""));
                                            xpath = xpath.Replace(CP.L(15698), _Filter.ID);
                                            if (nav.Select(xpath).Count > 0)
                                            {
                                                catalogTreeNode = GetProductNode(xPathNodeIterator, _Node.RootDirectory);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    catalogTreeNode = GetProductNode(xPathNodeIterator, _Node.RootDirectory);
                                }
                            }
                            else
                            {
                                catalogTreeNode = GetProductNode(xPathNodeIterator, _Node.RootDirectory);
                            }
                        }
                        else
                        {
                            // Category entries follow the same rules as products but are tested
                            // with the category template, m_FilterCategoryAndSearchstring.
                            if (xPathNodeIterator.Current.LocalName.Equals(this.m_CategoryString))
                            {
                                if (flag)
                                {
                                    if (_Filter.ID.Length > 0)
                                    {
                                        if (_Filter.Type == CatalogFilterEnum.Category)
                                        {
                                            if (xPathNodeIterator.Current.GetAttribute(this.m_LinkAttribute, "").Contains(_Filter.ID))
                                            {
                                                catalogTreeNode = GetCategoryNode(xPathNodeIterator, _Node.RootDirectory);
                                            }
                                            else
                                            {
                                                XPathNavigator nav = xPathNodeIterator.Current;
                                                string xpath = this.m_FilterCategoryAndSearchstring;
                                                string str = xPathNodeIterator.Current.GetAttribute(this.m_ProductDBIDAttribute, "").ToString();
                                                xpath = xpath.Replace(CP.L(15695), str);
                                                xpath = xpath.Replace(CP.L(15698), _Filter.ID.ToString());
                                                if (nav.Select(xpath).Count > 0)
                                                {
                                                    catalogTreeNode = GetCategoryNode(xPathNodeIterator, _Node.RootDirectory);
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        catalogTreeNode = GetCategoryNode(xPathNodeIterator, _Node.RootDirectory);
                                    }
                                }
                                else
                                {
                                    catalogTreeNode = GetCategoryNode(xPathNodeIterator, _Node.RootDirectory);
                                }
                            }
                        }
                        // With a null filter every node found is added, with no text phrase check.
                        if (catalogTreeNode != (CatalogTreeNode)null)
                        {
                            // A Textphrase filter also needs the label to contain the search text,
                            // ignoring case. A search for "Pump" keeps "Water pump" but drops
                            // "Valve".
                            if (_Filter != null && _Filter.Type == CatalogFilterEnum.Textphrase)
                            {
                                if (!catalogTreeNode.PreviewDescription.ToLower().Contains(_Filter.SearchString.ToLower()))
                                {
                                    continue;
                                }
                            }
                            arrayList.Add(catalogTreeNode);
                        }
                    }
                    // The list is sorted only on success. The catch block below returns whatever
                    // was collected, unsorted.
                    arrayList.Sort(new CatalogTreeNodeSorter());
                    return arrayList;
                }
                catch (Exception ex)
                {
                    Logging.Log(this, CP.L(15930), ex.ToString(), LoggingType.Error);
                    return arrayList;
                }
            }
            // A null producer node gives an empty list.
            return arrayList;
        }
        #endregion Get Product nodes for Producer Node

        #region Get Product Nodes for Category Node
        /// <summary>
        /// Gets all product nodes for a category node in relation to a filter
        /// </summary>
        /// <param name="_CNode">a category node</param>
        /// <param name="_Filter">the filter string</param>
        /// <returns>An arraylist with the product nodes and its filtered subcategories</returns>
        public ArrayList GetProductNodes(CatalogTreeNodeCategory _CNode, ProducerCatalogFilterProduct _Filter)
        {
            ArrayList arrayList = new ArrayList();
            bool flag = false;
            if (_CNode != (CatalogTreeNodeCategory)null)
            {
                if (_Filter != null)
                {
                    flag = true;
                }
                try
                {
                    string path = Path.Combine(_CNode.RootDirectory, this.m_AssemblyFile);
                    // Same entry selection and filter rules as the producer overload, but the
                    // query is restricted to the entries of the given category by putting its
                    // CategoryDBID into CP.L(15695).
                    string str = this.m_DirerctoryCategoryElements.Replace(CP.L(15695), _CNode.CategoryDBID);
                    XPathDocument xPathDocument = new XPathDocument(path);
                    XPathNodeIterator xPathNodeIterator = xPathDocument.CreateNavigator().Select(str);
                    while (xPathNodeIterator.MoveNext())
                    {
                        CatalogTreeNode catalogTreeNode = null;
                        if (xPathNodeIterator.Current.LocalName.Equals(this.m_ProductString))
                        {
                            if (flag)
                            {
                                if (_Filter.ID.Length > 0)
                                {
                                    if (_Filter.Type == CatalogFilterEnum.Category)
                                    {
                                        if (xPathNodeIterator.Current.GetAttribute(this.m_LinkAttribute, "").Contains(_Filter.ID))
                                        {
                                            catalogTreeNode = GetProductNode(xPathNodeIterator, _CNode.RootDirectory);
                                        }
                                        else
                                        {
                                            XPathNavigator nav = xPathNodeIterator.Current;
                                            string xpath = this.m_FilterProductCategory;
                                            xpath = xpath.Replace(CP.L(15695), xPathNodeIterator.Current.GetAttribute(this.m_ProductDBIDAttribute, ""));
                                            xpath = xpath.Replace(CP.L(15698), _Filter.ID);
                                            if (nav.Select(xpath).Count > 0)
                                            {
                                                catalogTreeNode = GetProductNode(xPathNodeIterator, _CNode.RootDirectory);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    catalogTreeNode = GetProductNode(xPathNodeIterator, _CNode.RootDirectory);
                                }
                            }
                            else
                            {
                                catalogTreeNode = GetProductNode(xPathNodeIterator, _CNode.RootDirectory);
                            }
                        }
                        else
                        {
                            if (xPathNodeIterator.Current.LocalName.Equals(this.m_CategoryString))
                            {
                                if (flag)
                                {
                                    if (_Filter.ID.Length > 0)
                                    {
                                        if (_Filter.Type == CatalogFilterEnum.Category)
                                        {
                                            if (xPathNodeIterator.Current.GetAttribute(this.m_LinkAttribute, "").Contains(_Filter.ID))
                                            {
                                                catalogTreeNode = GetCategoryNode(xPathNodeIterator, _CNode.RootDirectory);
                                            }
                                            else
                                            {
                                                XPathNavigator nav = xPathNodeIterator.Current;
                                                string xpath = this.m_FilterCategoryAndSearchstring;
                                                xpath = xpath.Replace(CP.L(15695), xPathNodeIterator.Current.GetAttribute(this.m_ProductDBIDAttribute, ""));
                                                xpath = xpath.Replace(CP.L(15698), _Filter.ID);
                                                if (nav.Select(xpath).Count > 0)
                                                {
                                                    catalogTreeNode = GetCategoryNode(xPathNodeIterator, _CNode.RootDirectory);
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        catalogTreeNode = GetCategoryNode(xPathNodeIterator, _CNode.RootDirectory);
                                    }
                                }
                                else
                                {
                                    catalogTreeNode = GetCategoryNode(xPathNodeIterator, _CNode.RootDirectory);
                                }
                            }
                        }
                        // The Textphrase label check is applied here as at the producer level.
                        if (catalogTreeNode != (CatalogTreeNode)null)
                        {
                            if (_Filter != null && _Filter.Type == CatalogFilterEnum.Textphrase)
                            {
                                if (!catalogTreeNode.PreviewDescription.ToLower().Contains(_Filter.SearchString.ToLower()))
                                {
                                    continue;
                                }
                            }
                            arrayList.Add(catalogTreeNode);
                        }
                    }
                    arrayList.Sort(new CatalogTreeNodeSorter());
                    return arrayList;
                }
                catch (Exception ex)
                {
                    // On failure the error is logged and the partly filled, unsorted list is
                    // returned.
                    Logging.Log(this, CP.L(15969), ex.ToString(), LoggingType.Error);
                    return arrayList;
                }
            }
            return arrayList;
        }
        #endregion Get Product Nodes for Category Node

        #region Get Product Nodes for Product Node
        /// <summary>
        /// Gets all product nodes for a product node and a specified filter
        /// </summary>
        /// <param name="_PNode">A product Node</param>
        /// <param name="_Filter">An active Filter</param>
        /// <returns>An arraylist with the sub nodes of the product node</returns>
        public ArrayList GetProductNodes(CatalogTreeNodeProduct _PNode, ProducerCatalogFilterProduct _Filter)
        {
            ArrayList arrayList = new ArrayList();
            bool flag = false;
            if (_PNode != (CatalogTreeNodeProduct)null)
            {
                if (_Filter != null)
                {
                    flag = true;
                }
                try
                {
                    string path = Path.Combine(_PNode.RootDirectory, this.m_AssemblyFile);
                    // The entries below the given product are selected by putting its AssemblyDBID
                    // into the placeholder.
                    string str = this.m_DirecotoryProductElement.Replace(CP.L(15695), _PNode.AssemblyDBID);
                    XPathDocument xPathDocument = new XPathDocument(path);
                    XPathNodeIterator xPathNodeIterator = xPathDocument.CreateNavigator().Select(str);
                    while (xPathNodeIterator.MoveNext())
                    {
                        CatalogTreeNode catalogTreeNode = null;
                        if (xPathNodeIterator.Current.LocalName.Equals(this.m_ProductString))
                        {
                            if (flag)
                            {
                                if (_Filter.ID.Length > 0)
                                {
                                    if (_Filter.Type == CatalogFilterEnum.Category)
                                    {
                                        if (xPathNodeIterator.Current.GetAttribute(this.m_LinkAttribute, "").Contains(_Filter.ID))
                                        {
                                            catalogTreeNode = GetProductNode(xPathNodeIterator, _PNode.RootDirectory);
                                        }
                                        else
                                        {
                                            XPathNavigator nav = xPathNodeIterator.Current;
                                            string xpath = this.m_FilterProductCategory;
                                            xpath = xpath.Replace(CP.L(15695), xPathNodeIterator.Current.GetAttribute(this.m_ProductDBIDAttribute, ""));
                                            xpath = xpath.Replace(CP.L(15698), _Filter.ID);
                                            if (nav.Select(xpath).Count > 0)
                                            {
                                                catalogTreeNode = GetProductNode(xPathNodeIterator, _PNode.RootDirectory);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    catalogTreeNode = GetProductNode(xPathNodeIterator, _PNode.RootDirectory);
                                }
                            }
                            else
                            {
                                catalogTreeNode = GetProductNode(xPathNodeIterator, _PNode.RootDirectory);
                            }
                        }
                        else
                        {
                            if (xPathNodeIterator.Current.LocalName.Equals(this.m_CategoryString))
                            {
                                if (flag)
                                {
                                    if (_Filter.ID.Length > 0)
                                    {
                                        if (_Filter.Type == CatalogFilterEnum.Category)
                                        {
                                            if (xPathNodeIterator.Current.GetAttribute(this.m_LinkAttribute, "").Contains(_Filter.ID))
                                            {
                                                catalogTreeNode = GetCategoryNode(xPathNodeIterator, _PNode.RootDirectory);
                                            }
                                            else
                                            {
                                                XPathNavigator nav = xPathNodeIterator.Current;
                                                string xpath = this.m_FilterCategoryAndSearchstring;
                                                xpath = xpath.Replace(CP.L(15695), xPathNodeIterator.Current.GetAttribute(this.m_ProductDBIDAttribute, ""));
                                                xpath = xpath.Replace(CP.L(15698), _Filter.ID);
                                                if (nav.Select(xpath).Count > 0)
                                                {
                                                    catalogTreeNode = GetCategoryNode(xPathNodeIterator, _PNode.RootDirectory);
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        catalogTreeNode = GetCategoryNode(xPathNodeIterator, _PNode.RootDirectory);
                                    }
                                }
                                else
                                {
                                    catalogTreeNode = GetCategoryNode(xPathNodeIterator, _PNode.RootDirectory);
                                }
                            }
                        }
                        // Unlike the other two overloads, there is no Textphrase label check here,
                        // so every admitted child entry is kept.
                        if (catalogTreeNode != (CatalogTreeNode)null)
                        {
                            int num = arrayList.Add(catalogTreeNode);
                        }
                    }
                    arrayList.Sort(new CatalogTreeNodeSorter());
                    return arrayList;
                }
                catch (Exception ex)
                {
                    Logging.Log(this, CP.L(16008), ex.ToString(), LoggingType.Error);
                    return arrayList;
                }
            }
            return arrayList;
        }
        #endregion Get Product Nodes for Product Node
        #endregion Get GET_NODES

		#region Filter
        #region Filter Name
		/// <summary>
		/// Gets all Producer Nodes by a Name Filter
		/// </summary>
		/// <param name="_Filter">The Filter string</param>
		/// <returns>An arratlist with all producernodes filterred by name</returns>
        public ArrayList GetProducerNodesByFilter(ProducerCatalogFilterProduct _Filter)
		{
			// All valid producers are taken without a roster check. The match below is a
			// case-sensitive substring test on the folder name.
			ArrayList arrayList = this.GetProducerNodes();
			ArrayList arrayList2 = new ArrayList();
			IEnumerator enumerator = arrayList.GetEnumerator();
			while (enumerator.MoveNext())
			{
                CatalogTreeNodeProducerInfo producerInfoNode = (CatalogTreeNodeProducerInfo) enumerator.Current;
				if (producerInfoNode.PreviewDescription.Contains(_Filter.SearchString))
				{
					int num = arrayList2.Add(producerInfoNode);
				}
			}
			return arrayList2;
		}
		#endregion // Filter Name
		#endregion // Filter

		#region Roster FireUp
		/// <summary>
		/// Rebuilds the roster file from scratch and overwrites any existing one. Each entry stores
		/// a producer's folder name, which is what the roster check and GetRoster read back.
		/// </summary>
		internal static void SaveToRoster(ArrayList _ProducerToSave)
		{
			XmlDocument xmlDocument = new XmlDocument();
            // The root element name is the same one the roster readers move to.
            XmlElement xmlElement = xmlDocument.CreateElement(CP.L(15895));
			XmlNode newChild = xmlDocument.AppendChild(xmlElement);
            // The declaration is inserted before the root element so that it heads the saved file.
            XmlDeclaration newChild2 = xmlDocument.CreateXmlDeclaration(CP.L(16093), null, null);
			XmlNode newChild3 = xmlDocument.InsertBefore(newChild2, xmlElement);
			for (int i = 0; i < _ProducerToSave.Count; i++)
			{
				// Entries that are not producer info objects are skipped silently.
				CatalogTreeNodeProducerInfo _Node = _ProducerToSave[i] as CatalogTreeNodeProducerInfo;
				if (_Node != (CatalogTreeNodeProducerInfo)null)
				{
					// Only the folder name is stored, so a producer is identified by its folder
					// name, not by its full path.
					string fileName = Path.GetFileName(_Node.RootDirectory);
                    XmlElement xmlElement2 = xmlDocument.CreateElement(CP.L(16425));
                    xmlElement2.SetAttribute(CP.L(14826), fileName);
                    XmlNode newChild4 = xmlElement.AppendChild(xmlElement2);
				}
			}
            // The roster file is written under GlobalConfig.DatabasePath, not under the catalog
            // path.
            string filename = Path.Combine(GlobalConfig.DatabasePath, CP.L(15850));
			xmlDocument.Save(filename);
		}
        public ArrayList GetRoster()
		{
			ArrayList result = new ArrayList();
            // With no roster file, an empty list is returned.
            if (!File.Exists(Path.Combine(GlobalConfig.DatabasePath, CP.L(15850))))
			{
				return new ArrayList();
			}

            XPathDocument xPathDocument = new XPathDocument(Path.Combine(GlobalConfig.DatabasePath, CP.L(15850)));
			XPathNavigator xPathNavigator = xPathDocument.CreateNavigator();
            bool flag = xPathNavigator.MoveToChild(CP.L(15895), "");
			bool flag2 = xPathNavigator.MoveToFirstChild();
            // Folder names are returned as strings in document order; children with an empty or
            // missing name attribute are skipped.
            if (xPathNavigator.GetAttribute(CP.L(14826), "") != string.Empty)
			{
                int num = result.Add(xPathNavigator.GetAttribute(CP.L(14826), ""));
			}
			while (xPathNavigator.MoveToNext())
			{
                if (xPathNavigator.GetAttribute(CP.L(14826), "") != string.Empty)
				{
                    int num2 = result.Add(xPathNavigator.GetAttribute(CP.L(14826), ""));
				}
			}
			return result;
		}
		#endregion // Roster FireUp

        #region Get Producer Information
        #region Get PostalCode Filtered Information
        /// <summary>
        /// Gets all Producer nodes in relation to a postal code filter
        /// </summary>
        /// <param name="_Filter">The Postal Code Filter</param>
        /// <returns>An Arraylist filled with nodes in relation to the post code filter</returns>
        public ArrayList GetProducerNodesByFilter(ProducerCatalogFilterProducer _Filter)
        {
            // Keeps the producers whose name contains the search text and whose company postal
            // code passes the lower and upper bounds selected in the filter's Type flags.
            ArrayList producerNodes = this.GetProducerNodes();
            ArrayList arrayList = new ArrayList();
            if (producerNodes.Count > 0)
            {
                foreach (CatalogTreeNodeProducerInfo item in producerNodes)
                {
                    bool flag = true;
                    // The company file is named after the producer folder and sits inside it.
                    string path = CompanyFilePath(item.RootDirectory);
                    // cNode only holds the postal code read for comparison; the producer info
                    // item, not cNode, is what goes into the result.
                    CatalogTreeNodeProducer cNode = new CatalogTreeNodeProducer();
                    cNode.PreviewDescription = ResourceHelper.GetString(CP.L(9052));
                    cNode.RootDirectory = item.RootDirectory;
                    // Producers without a company file are never included, whatever the filter.
                    if (File.Exists(path))
                    {
                        XPathDocument xPathDocument = new XPathDocument(path);
                        XPathNavigator xPathNavigator = xPathDocument.CreateNavigator();
                        // The first move reaches the root element; the second reaches the detail
                        // element whose attributes are read.
                        bool flag2 = xPathNavigator.MoveToFirstChild();
                        bool flag3 = xPathNavigator.MoveToFirstChild();
                        // The lower-cased producer name is matched against the lower-cased search
                        // string.
                        if (item.PreviewDescription.ToLower().Contains(_Filter.SearchString.ToLower()))
                        {
                            // Postal codes are compared as strings, character by character, not as
                            // numbers.
                            cNode.PostalCode = xPathNavigator.GetAttribute(CP.L(16134), "");
                            // For the lower bound, the first differing position decides: a smaller
                            // filter character passes and a larger one excludes. With lower
                            // "40000", code "38100" fails at the first character, while "40100"
                            // passes at the third. Equal prefixes pass.
                            if ((_Filter.Type & ProducerFilterType.LowerPostalCode) == ProducerFilterType.LowerPostalCode)
                            {
                                for (int i = 0; i < cNode.PostalCode.Length; i++)
                                {
                                    if (_Filter.LowerPostalCode.Length > i)
                                    {
                                        if (_Filter.LowerPostalCode[i] < cNode.PostalCode[i])
                                            break;
                                        else if (_Filter.LowerPostalCode[i] > cNode.PostalCode[i])
                                        {
                                            flag = false;
                                            break;
                                        }
                                    }
                                }
                            }
                            // The upper bound mirrors this. With upper "49999", code "50000" fails
                            // at the first character, while "49000" passes at the third.
                            if ((_Filter.Type & ProducerFilterType.UpperPostalCode) == ProducerFilterType.UpperPostalCode)
                            {
                                for (int i = 0; i < cNode.PostalCode.Length; i++)
                                {
                                    if (_Filter.UpperPostalCode.Length > i)
                                    {
                                        if (_Filter.UpperPostalCode[i] > cNode.PostalCode[i])
                                            break;
                                        else if (_Filter.UpperPostalCode[i] < cNode.PostalCode[i])
                                        {
                                            flag = false;
                                            break;
                                        }
                                    }
                                }
                            }
                            // The producer is kept only if neither bound check cleared the flag.
                            if (flag)
                                arrayList.Add(item);
                        }
                    }
                }
            }
            return arrayList;
        }
        #endregion
        #region Get Company Node
        /// <summary>
        /// Gets the producer node information
        /// </summary>
        /// <param name="_CompanyNode">The node with the root path</param>
        public void FillCompanyNode(CatalogTreeNodeProducer _CompanyNode)
        {
            // Writes the company file. Details go into attributes of the first child, the small
            // icon into the second child and the logo into the third. GetCompanyNode reads these
            // children by position.
            XmlDocument xmlDocument = new XmlDocument();
            XmlElement xmlElement = xmlDocument.CreateElement(CP.L(16045));
            xmlDocument.AppendChild(xmlElement);
            XmlElement xmlElement2 = xmlDocument.CreateElement(CP.L(16070));
            // The declaration is placed before the root element so that it heads the saved file.
            XmlDeclaration newChild = xmlDocument.CreateXmlDeclaration(CP.L(16093), null, null);
            XmlNode xmlNode = xmlDocument.InsertBefore(newChild, xmlElement);
            xmlElement2.SetAttribute(CP.L(14826), _CompanyNode.Name);
            xmlElement2.SetAttribute(CP.L(16100), _CompanyNode.Address1);
            xmlElement2.SetAttribute(CP.L(16117), _CompanyNode.Address2);
            xmlElement2.SetAttribute(CP.L(16117), _CompanyNode.Address2);
            xmlElement2.SetAttribute(CP.L(16134), _CompanyNode.PostalCode);
            xmlElement2.SetAttribute(CP.L(16155), _CompanyNode.Town);
            xmlElement2.SetAttribute(CP.L(16164), _CompanyNode.Country);
            xmlElement2.SetAttribute(CP.L(16179), _CompanyNode.Url);
            xmlElement2.SetAttribute(CP.L(16186), _CompanyNode.Phone);
            xmlElement2.SetAttribute(CP.L(16197), _CompanyNode.MailAddress);
            xmlElement2.SetAttribute(CP.L(15293), _CompanyNode.Fax);
            XmlNode xmlNode2 = xmlElement.AppendChild(xmlElement2);
            // Images are encoded as PNG and stored as Base64 text inside the XML.
            MemoryStream memoryStream = new MemoryStream();
            if (_CompanyNode.SmallIcon != null)
            {

                // The icon's Base64 text goes into an attribute of its element, which
                // GetCompanyNode reads with GetAttribute.
                _CompanyNode.SmallIcon.Save(memoryStream, System.Drawing.Imaging.ImageFormat.Png);
                string inArray = Convert.ToBase64String(memoryStream.ToArray());
                xmlElement2 = xmlDocument.CreateElement(CP.L(16220));
                xmlElement2.SetAttribute(CP.L(16239), inArray);
                XmlNode xmlNode3 = xmlElement.AppendChild(xmlElement2);
                memoryStream.Close();
            }
            if (_CompanyNode.Logo != null)
            {
                memoryStream = new MemoryStream();
                _CompanyNode.Logo.Save(memoryStream, System.Drawing.Imaging.ImageFormat.Png);
                string inArray2 = Convert.ToBase64String(memoryStream.ToArray());
                xmlElement2 = xmlDocument.CreateElement(CP.L(16254));
                XmlElement xmlElement3 = xmlDocument.CreateElement(CP.L(16263));
                // The logo's Base64 text goes into the text of a child element, which is why
                // GetCompanyNode reads it through the child's Value.
                xmlElement3.InnerText = inArray2;
                XmlNode xmlNode4 = xmlElement2.AppendChild(xmlElement3);
                xmlElement2.SetAttribute(CP.L(16274), CP.L(16254));
                xmlElement2.SetAttribute(CP.L(16297), _CompanyNode.Logo.GetType().ToString());
                XmlNode xmlNode5 = xmlElement.AppendChild(xmlElement2);
                memoryStream.Close();
            }
            // Any existing company file in the producer folder is overwritten.
            xmlDocument.Save(CompanyFilePath(_CompanyNode.RootDirectory));
        }
        public CatalogTreeNodeProducer GetCompanyNode(string _RootPath)
        {
            // Always returns a node with a resource-string label and the given root. Its other
            // fields keep their defaults when there is no company file.
            CatalogTreeNodeProducer catalogTreeNodeProducer = new CatalogTreeNodeProducer();
            catalogTreeNodeProducer.PreviewDescription = ResourceHelper.GetString(CP.L(9052));
            catalogTreeNodeProducer.RootDirectory = _RootPath;
            string path = CompanyFilePath(_RootPath);
            if (File.Exists(path))
            {
                XPathDocument xPathDocument = new XPathDocument(Path.Combine(_RootPath, path));
                XPathNavigator xPathNavigator = xPathDocument.CreateNavigator();
                // Moves to the root element and then to the detail element, mirroring the layout
                // FillCompanyNode writes.
                bool flag = xPathNavigator.MoveToFirstChild();
                bool flag2 = xPathNavigator.MoveToFirstChild();
                catalogTreeNodeProducer.Name = xPathNavigator.GetAttribute(CP.L(14826), "");
                catalogTreeNodeProducer.Address1 = xPathNavigator.GetAttribute(CP.L(16100), "");
                catalogTreeNodeProducer.Address2 = xPathNavigator.GetAttribute(CP.L(16117), "");
                catalogTreeNodeProducer.PostalCode = xPathNavigator.GetAttribute(CP.L(16134), "");
                catalogTreeNodeProducer.Town = xPathNavigator.GetAttribute(CP.L(16155), "");
                catalogTreeNodeProducer.Country = xPathNavigator.GetAttribute(CP.L(16164), "");
                catalogTreeNodeProducer.Url = xPathNavigator.GetAttribute(CP.L(16179), "");
                catalogTreeNodeProducer.Phone = xPathNavigator.GetAttribute(CP.L(16186), "");
                catalogTreeNodeProducer.MailAddress = xPathNavigator.GetAttribute(CP.L(16197), "");
                catalogTreeNodeProducer.Fax = xPathNavigator.GetAttribute(CP.L(15293), "");
                MemoryStream memoryStream = null;
                // Moves to the icon element. If there is none, the navigator stays put, the lookup
                // returns an empty string, decoding gives no bytes and no icon is set.
                bool flag3 = xPathNavigator.MoveToNext();
                string base64String = xPathNavigator.GetAttribute(CP.L(16239), "");
                try
                {
                    // Decoding or image errors are logged and leave the icon unset; reading
                    // continues with the logo.
                    memoryStream = new MemoryStream(Convert.FromBase64String(base64String));
                    if (memoryStream.Length > 0L)
                    {
                        using (Image image = Image.FromStream(memoryStream))
                        {
                            // The image is copied into a new Bitmap because an image loaded with
                            // Image.FromStream needs its stream kept open, and this stream is
                            // closed below.
                            catalogTreeNodeProducer.SmallIcon = new Bitmap(image);
                        }
                    }
                }
                catch (Exception ex)
                {
                    Logging.Log(this, CP.L(16315), ex, LoggingType.Error);
                }
                finally
                {
                    if (memoryStream != null)
                    {
                        memoryStream.Close();
                    }
                }
                // Moves to the logo element and into its child, whose text holds the Base64 logo.
                bool flag4 = xPathNavigator.MoveToNext();
                bool flag5 = xPathNavigator.MoveToFirstChild();
                string value = xPathNavigator.Value;
                try
                {
                    memoryStream = new MemoryStream(Convert.FromBase64String(value));
                    if (memoryStream.Length > 0L)
                    {
                        using (Image image = Image.FromStream(memoryStream))
                        {
                            catalogTreeNodeProducer.Logo = new Bitmap(image);
                        }
                    }
                }
                catch (Exception ex2)
                {
                    Logging.Log(this, CP.L(16315), ex2, LoggingType.Error);
                }
                finally
                {
                    if (memoryStream != null)
                    {
                        memoryStream.Close();
                    }
                }
            }
            return catalogTreeNodeProducer;
        }
        /// <summary>
        /// The company file of a producer folder: named after the folder, with the extension from
        /// CP.L(16306), inside that folder.
        /// </summary>
        /// <param name="_RootPath">The producer folder</param>
        private static string CompanyFilePath(string _RootPath)
        {
            // A root of D:\Catalog\ProducerA yields D:\Catalog\ProducerA\ProducerA followed by the
            // CP.L(16306) extension.
            return Path.Combine(_RootPath, Path.GetFileName(_RootPath) + CP.L(16306));
        }
        #endregion
        #endregion

        #region Private functions used in this class

        #region FillTreeView functions
        /// <summary>
        /// Links the data of the XML file with the treeview node
        /// </summary>
        /// <param name="_ProductNodes">All product nodes from XML file in relation to the filter</param>
        /// <param name="_RootPath">The Path to the root directory</param>
        /// <returns>Returns a CatalogTreeNodeCategory</returns>
        private CatalogTreeNodeCategory GetCategoryNode(XPathNodeIterator _ProductNodes, string _RootPath)
        {
            // A null iterator gives null. Otherwise the node is built from the iterator's current
            // entry.
            if (_ProductNodes != null)
            {
                  CatalogTreeNodeCategory catalogTreeNodeCategory = new CatalogTreeNodeCategory();
                  catalogTreeNodeCategory.NodeType = CatalogTreeNodeType.Category;
                  catalogTreeNodeCategory.PreviewDescription = _ProductNodes.Current.GetAttribute(this.m_NameAttribute, "");
                  catalogTreeNodeCategory.RootDirectory = _RootPath;
                  // This id is later substituted into the category template by the GetProductNodes
                  // overload for category nodes.
                  catalogTreeNodeCategory.CategoryDBID = _ProductNodes.Current.GetAttribute(this.m_ProductDBIDAttribute, "");
                  catalogTreeNodeCategory.CategoryType = CatalogTreeNodeCategoryType.CatalogIncluded;
                return catalogTreeNodeCategory;
            }
            return null;
        }

        /// <summary>
        /// Links the data of the XML file with the treeview node
        /// </summary>
        /// <param name="_DataNode">A Product node with all its descriptions</param>
        /// <param name="_RootPath">The path to the root directory</param>
        /// <returns>a prouct treeview node</returns>
        private CatalogTreeNodeProduct GetProductNode(XPathNodeIterator _DataNode, string _RootPath)
        {
            if (_DataNode != null)
            {
                CatalogTreeNodeProduct catalogTreeNodeProduct = new CatalogTreeNodeProduct();
                catalogTreeNodeProduct.NodeType = CatalogTreeNodeType.Product;
                catalogTreeNodeProduct.PreviewDescription = _DataNode.Current.GetAttribute(this.m_NameAttribute, "");
                catalogTreeNodeProduct.RootDirectory = _RootPath;
                // This id is later substituted into the product template by the GetProductNodes
                // overload for product nodes.
                catalogTreeNodeProduct.AssemblyDBID = _DataNode.Current.GetAttribute(this.m_ProductDBIDAttribute, "");
                // Separators in the stored relative drawing path are replaced before the path is
                // combined with the producer root.
                catalogTreeNodeProduct.AssemblyDrawingPath = Path.Combine(_RootPath, _DataNode.Current.GetAttribute(this.m_ProductDrawingAttribute, "").Replace(CP.L(16346), CP.L(540)));
                // A clone is used so that walking the child elements does not move the iterator's
                // current position, which the caller's loop still relies on.
                XPathNavigator xPathNavigator = _DataNode.Current.Clone();
                // Walks the sibling child elements named CP.L(16400) of the product on this clone.
                bool more = xPathNavigator.MoveToChild(CP.L(16400), "");
                while (more)
                {
                    // Each such child may hold a CP.L(16349) element whose CP.L(16360) attribute
                    // is a path relative to the producer root.
                    if (xPathNavigator.MoveToChild(CP.L(16349), ""))
                    {
                        string path = Path.Combine(_RootPath, xPathNavigator.GetAttribute(CP.L(16360), ""));
                        // Separators are replaced in the combined path before the existence check.
                        path = path.Replace(CP.L(16367), CP.L(16380));
                        if (File.Exists(path))
                        {
                            // Only files whose extension ends with CP.L(16393) are read. Each
                            // match overwrites PdfData, so the last matching file wins.
                            if (Path.GetExtension(path).EndsWith(CP.L(16393)))
                            {
                                FileInfo fileInfo = new FileInfo(path);
                                using (Stream stream = fileInfo.OpenRead())
                                {
                                    BinaryReader binaryReader = new BinaryReader(stream);
                                    catalogTreeNodeProduct.PdfData = new byte[stream.Length];
                                    // The whole file is read in a single call into a buffer sized
                                    // to the stream length cast to int.
                                    int num = binaryReader.Read(catalogTreeNodeProduct.PdfData, 0, (int)stream.Length);
                                    stream.Close();
                                }
                            }
                        }
                        // Returns to the CP.L(16400) element so that MoveToNext continues among
                        // its siblings. This is needed only when the inner move succeeded.
                        xPathNavigator.MoveToParent();
                    }
                    more = xPathNavigator.MoveToNext(CP.L(16400), "");
                }
                // The company file is read again for every product node built. GetCompanyNode
                // returns an object whenever it does not throw.
                CatalogTreeNodeProducer catalogTreeNodeProducer = this.GetCompanyNode(_RootPath);
                if (catalogTreeNodeProducer != (CatalogTreeNodeProducer)null)
                {
                    catalogTreeNodeProduct.Company = catalogTreeNodeProducer.Name;
                    catalogTreeNodeProduct.CompanyLink = catalogTreeNodeProducer.Url;
                    // The company URL serves as both the link target and its display text.
                    catalogTreeNodeProduct.CompanyLinkText = catalogTreeNodeProducer.Url;
                }
                return catalogTreeNodeProduct;
            }
            return null;
        }
        #endregion FillTreeView functions

        #endregion // Private functions used in this class
	}
}
