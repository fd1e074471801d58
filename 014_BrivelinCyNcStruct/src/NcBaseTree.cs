using System;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// NC Baum.
    /// </summary>
    public class NcBaseTree
    {
        #region private Attribute
        /// <summary>
        /// NC Wurzelelement.
        /// </summary>
        private NcNode mRootNode;
        /// <summary>
        /// Vater Element.
        /// Wird von der UI benötigt.
        /// </summary>
        private NcBaseTree mParentTree;
        /// <summary>
        /// Baum des Gastgebers; ist er gesetzt, sucht die Parameterauswertung dessen Wurzelparameter statt der eigenen.
        /// </summary>
        internal NcBaseTree mHostNcObj;
        #endregion

        /// <summary>
        /// The tree then has no parent tree.
        /// </summary>
        internal NcBaseTree()
        {
            this.InitNcBaseTree(null);
        }

        /// <summary>
        /// Kreieren eines NC-Baumes.
        /// </summary>
        /// <param name="parentTree">Elternteil.</param>
		public NcBaseTree(NcBaseTree parentTree)
        {
            this.mParentTree = parentTree;
            // No master parameter list is passed, so the root starts with no parameters.
            this.InitNcBaseTree(null);
        }

        private void InitNcBaseTree(NcParaCollection mastParaList)
        {
            // The root node's parent is the tree itself, which makes it the end point for every
            // upward walk.
            this.mRootNode = new NcNode(this);
            this.mRootNode.Name = StringTable.Get(783);

            //Beim Erstellen der UncTree ist zu beachten, daß der Parameter zu diesem
            //im dialog bereits bekannt ist
            if (mastParaList != null)
            {
                foreach (NcPara para in mastParaList)
                {
                    // The parameters are added as the same objects, not as clones, so they are
                    // shared with mastParaList.
                    int index = this.mRootNode.Parameter.Add(para);
                }
            }
        }

        /// <summary>
        /// Berechnung der Parameter der einzelnen Knoten.
        /// </summary>
        /// <param name="root">Bei null wird Root verwendet. Ansonsten Teilbaum.</param>
        /// <returns>True bei Erfolg.</returns>
		protected bool ComputeMovementsAndParameter(NcNode root)
        {
            try
            {
                // Null means the whole tree.
                if (root == null) root = this.Root;

                // Exceptions become false, so the caller cannot tell which node failed.
                return (root.ComputeMovementsAndParameter());
            }
            catch
            {
                return (false);
            }
        }

        /// <summary>
        /// Initialempfehlung:
        /// Parameteränderungen und Translations- und Rotationsmatritzen aller Knoten berechnen
        /// und danach die Solidobjectsaller Knoten erzeugen.
        /// </summary>
        /// <param name="root">Bei null wird Root verwendet. Ansonsten Teilbaum.</param>
        /// <returns>True bei Erfolg.</returns>
		internal bool ComputeTree(NcNode root)
        {
            try
            {
                // Order matters: parameters and movements must be evaluated before the solids are
                // built from them.
                if (root == null) root = this.Root;

                // Parameter und Movements
                if (this.ComputeMovementsAndParameter(root))
                {
                    // Solids
                    root.InitAllSolidObjects();
                    if (root.ComputeSolidObjs())
                        return (true);
                }
                return (false);
            }
            catch
            {
                return (false);
            }
        }

        /// <summary>
        /// Vater Element.
        /// </summary>
        internal NcBaseTree ParentTree
        {
            get
            {
                return (this.mParentTree);
            }
        }

        /// <summary>
        /// Suche aller passiven Objekte auf der Nodefläche.
        /// </summary>
        /// <param name="root">Bei null wird Root verwendet. Ansonsten Teilbaum.</param>
        /// <param name="filter">Wenn null wird nach allen Knoten gefahndet.</param>
        /// <param name="nodeList">Ergebnisliste aller Knoten des Filters.</param>
        /// <returns>True bei Erfolg.</returns>
		public bool FindNodes(NcNode root, NcNodeFilterCollection filter, ref NcBaseObjCollection nodeList)
        {
            try
            {
                // Null root means the whole tree. nodeList must already exist, because it is
                // appended to and never created here.
                if (root == null) root = this.Root;

                // Pre-order: a node is added before its children.
                if (((NcBaseNode)root).IsInFilter(filter))
                    nodeList.Add(root);

                for (int i = 0; i < root.ClientCount; i++)
                {
                    // The result of a subtree search is ignored, so a failing subtree is skipped
                    // while the search goes on.
                    FindNodes(((NcBaseNode)root).GetClientNode(i), filter, ref nodeList);
                }
                return(true);
            }
            catch
            {
            }
            // On an exception the nodes gathered so far stay in nodeList.
            return (false);
        }

        /// <summary>
        /// Destruktor.
        /// Löschung des NC-Baumes.
        /// </summary>
        public void Dispose()
        {
            NcBaseObjCollection node = new NcBaseObjCollection();

            // A null filter collects every node, so every node in the tree is disposed.
            bool found = this.FindNodes(null, null, ref node);

            foreach (NcBaseNode n in node)
            {
                n.Dispose();
            }
        }

        /// <summary>
        /// NC Wurzelelement.
        /// </summary>
        public NcNode Root
        {
            get
            {
                return (this.mRootNode);
            }
        }
    }
}
