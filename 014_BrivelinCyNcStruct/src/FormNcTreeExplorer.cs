/*
 * Shows an NcTree in a single TreeView. The constructor hands the tree and the designer-created
 * TreeView to an NcTreeView helper, which does the filling. The display switches on this form
 * (parameters, movements, attributes, solids, machine and layer numbers, joints, root node) keep
 * no state of their own and read and write the helper's flags directly. The tree view is filled
 * from the tree only when the form's Load event fires.
 */
namespace Brivelin.CyNcStruct
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;

    public class FormNcTreeExplorer : Form
    {
        #region Constructor, Destructor

        public FormNcTreeExplorer(NcTree tree)
        {
            // InitializeComponent has to run first, because it creates treeView1; the helper built
            // two lines below receives that control and would otherwise get null.
            this.InitializeComponent();
            this.mNcTree = tree;
            this.m_NcTreeView = new NcTreeView(this.treeView1, this.mNcTree);
        }

        #endregion Constructor, Destructor

        #region Variables and Properties

        private NcTree mNcTree;
        private NcTreeView m_NcTreeView;
        private TreeView treeView1;

        internal TreeView ExplorerTreeView
        {
            get { return this.treeView1; }
            set { this.treeView1 = value; }
        }

        /// <summary>
        /// This and the other with... properties pass straight through to the helper, so the form
        /// holds no copy of these flags.
        /// </summary>
        public bool withParameter
        {
            get { return this.m_NcTreeView.withParameter; }
            set { this.m_NcTreeView.withParameter = value; }
        }

        public bool withMovements
        {
            get { return this.m_NcTreeView.withMovements; }
            set { this.m_NcTreeView.withMovements = value; }
        }

        public bool withAttributs
        {
            get { return this.m_NcTreeView.withAttributs; }
            set { this.m_NcTreeView.withAttributs = value; }
        }

        public bool withSolids
        {
            get { return this.m_NcTreeView.withSolids; }
            set { this.m_NcTreeView.withSolids = value; }
        }

        public bool withMachineNumber
        {
            get { return this.m_NcTreeView.withMachineNumber; }
            set { this.m_NcTreeView.withMachineNumber = value; }
        }

        public bool withLayerNumber
        {
            get { return this.m_NcTreeView.withLayerNumber; }
            set { this.m_NcTreeView.withLayerNumber = value; }
        }

        public bool withJoints
        {
            get { return this.m_NcTreeView.withJoints; }
            set { this.m_NcTreeView.withJoints = value; }
        }

        public bool withRootNode
        {
            get { return this.m_NcTreeView.withRootNode; }
            set { this.m_NcTreeView.withRootNode = value; }
        }

        #endregion Variables and Properties

        #region Methods

        /// <summary>
        /// Only the designer container is disposed here; the tree view, as a child in Controls, is
        /// disposed by the base Form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion Methods

        #region Windows Form Designer generated code

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private Container components = null;

        /// <summary>
        /// Eigene automatische Initialisierungsmethode.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormNcTreeExplorer));
            this.treeView1 = new System.Windows.Forms.TreeView();
            this.SuspendLayout();
            // 
            // treeView1
            // 
            resources.ApplyResources(this.treeView1, "treeView1");
            this.treeView1.Name = "treeView1";
            // 
            // FormNcTreeExplorer
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.treeView1);
            this.Name = "FormNcTreeExplorer";
            this.Load += new System.EventHandler(this.FormNcTreeExplorer_Load);
            this.ResumeLayout(false);
        }
        #endregion

        #region EventHandler inside Form

        /// <summary>
        /// Fills the view after construction, so the helper already holds the tree and the control
        /// when FillTreeView runs.
        /// </summary>
        private void FormNcTreeExplorer_Load(object sender, System.EventArgs e)
        {
            bool flag = this.m_NcTreeView.FillTreeView();
        }

        #endregion EventHandler inside Form
    }
} // End Namespace
