/*
 * Provides a drop-down button whose popup lists the material database as a tree, and lets the user
 * swap one entry of a caller-supplied AECMaterialList. InitializeSelection binds the control to a
 * list and a slot index. EndInit fills the tree from AECManager.MaterialDatabase. Clicking a
 * material node clones it into that slot and raises MaterialChanged. Clicking the button itself
 * opens the current material's own dialog instead.
 */
namespace Brivelin.CyAEC.Materials {
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Brivelin.CyAEC;
    using Brivelin.CyAEC.Collections;
    using Brivelin.CyCore;
    using Brivelin.PrilaZo;
    using Brivelin.MeltaBex;
    
    
    /// <summary>
    /// Repr艤entiert ein Steuerelement zum Ausw鋑len von AECMaterial-Objekten.
    /// Wird ein neues <see cref="AECMaterial"/> ausgewählt, so wird das Ereignis MaterialChanged ausgelöst.
    /// </summary>
    [ToolboxItem(true), DefaultEvent("MaterialChanged")]
    public class AECMaterialSelector : UserControl, ISupportInitialize {
        
        #region Members
        /// <summary>
        /// Slot in materialList that this control reads and replaces; valid only after
        /// InitializeSelection has checked it against the list's range.
        /// </summary>
        private int materialIndex;
        /// <summary>
        /// Held by reference from InitializeSelection, so ApplySelectedMaterial writes its
        /// replacement straight into the caller's list.
        /// </summary>
        private AECMaterialList materialList;
        private TreeView treeViewMaterial;
        /// <summary>
        /// Node applied most recently; null after InitializeSelection, which makes the next popup
        /// locate the current material by name instead.
        /// </summary>
        private TreeNode lastSelectedNode;
        private System.ComponentModel.IContainer components;
        private UltraDropDownButton buttonMaterial;
        private UltraPopupControlContainer popupContainerMaterial;
        #endregion
        #region Event Members
        private EventHandler EventMaterialChanged;
        #endregion
        
        #region Constructors
        public AECMaterialSelector() {
            this.InitializeComponent();
            // The tree view is created here rather than in InitializeComponent and is only
            // attached as the popup's content; it is in neither components nor Controls.
            this.treeViewMaterial = new TreeView();
            this.treeViewMaterial.Width = 350;
            this.treeViewMaterial.DoubleClick += this.treeViewMaterial_DoubleClick;
            this.treeViewMaterial.KeyDown += this.treeViewMaterial_KeyDown;
            this.treeViewMaterial.MouseDown += this.treeViewMaterial_MouseDown;
            this.popupContainerMaterial.PopupControl = this.treeViewMaterial;
            this.buttonMaterial.PopupItem = this.popupContainerMaterial;
        }
        #endregion
        
        #region Disposal
        
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
                // Because the tree view belongs to neither container, it has to be disposed
                // explicitly here.
                if (treeViewMaterial != null) {
                    treeViewMaterial.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion
        
        /// <summary>
        /// Called when after the component has been created in the Designer
        /// </summary>
        public void BeginInit() {
        }
        
        /// <summary>
        /// Called when the control is first initialized
        /// </summary>
        public void EndInit() {
            // The tree is filled only here, so a control that never gets EndInit shows an empty
            // popup, and the Opening and Opened handlers return early.
            FillTreeView();
        }
        #region Events
        
        /// <summary>
        /// 鄋erwacht, wenn das Material ge鋗dert wird.
        /// </summary>
        [Description("Occurs when the user selected another material and the property 'Material' has changed.")]
        public event EventHandler MaterialChanged {
            // Adds the handler without a lock: it combines delegates and retries the
            // CompareExchange until no other thread has swapped the field in between.
            add {
                System.EventHandler handler2;
                System.EventHandler handler = this.EventMaterialChanged;
                do {
                    handler2 = handler;
                    System.EventHandler handler3 = (EventHandler)Delegate.Combine(handler2, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref this.EventMaterialChanged, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
            // Same retry loop as add, using Delegate.Remove.
            remove {
                System.EventHandler handler2;
                System.EventHandler handler = this.EventMaterialChanged;
                do {
                    handler2 = handler;
                    System.EventHandler handler3 = (EventHandler)Delegate.Remove(handler2, value);
                    handler = System.Threading.Interlocked.CompareExchange(ref this.EventMaterialChanged, handler3, handler2);
                } while (((object)handler != (object)handler2));
            }
        }
        #endregion
        
        #region Properties
        
        /// <summary>
        /// Repr艤entiert das aktuelle Material oder null, falls kein Material verf黦bar ist.
        /// </summary>
        [Browsable(false)]
        public AECMaterial Material {
            get {
                // Indexes materialList directly, so InitializeSelection must have run before this
                // is read; the cast yields null if the entry is not an AECMaterial.
                return (this.materialList[this.materialIndex] as AECMaterial);
            }
        }
        #endregion
        
        #region Methods
        
        /// <summary>
        /// Initialisierung des Steuerelementes AECMaterialSelector
        /// </summary>
        public void InitializeSelection(AECMaterialList materialList, IAECMaterial material) {
            // Finds the slot with IndexOf; a material that is not in the list gives a negative
            // index and is rejected before the index overload runs.
            int materialIndex = materialList.IndexOf(material);
            if ((materialIndex < 0)) {
                throw new BaseInvalidOperationException(AECErrorNumbers.AECMaterialNotFound);
            }
            this.InitializeSelection(materialList, materialIndex);
        }
        
        /// <summary>
        /// Initialisierung des Steuerelementes AECMaterialSelector
        /// </summary>
        public void InitializeSelection(AECMaterialList materialList, int materialIndex) {
            // Accepts the list only if it is non-null, the index lies in 0..Count-1 and the slot
            // holds an entry; every other case falls through to the exception below.
            if (((materialList != null) 
                        && ((materialIndex >= 0) && (materialIndex < materialList.Count)))) {
                if ((materialList[materialIndex] != null)) {
                    this.materialList = materialList;
                    this.materialIndex = materialIndex;
                    this.lastSelectedNode = null;
                    this.buttonMaterial.Text = this.Material.Name;
                    return;
                }
            }
            throw new BaseInvalidOperationException(AECErrorNumbers.AECMaterialNotFound);
        }
        private void popupContainerMaterial_Opening(object sender, System.ComponentModel.CancelEventArgs e) {
            if ((this.treeViewMaterial.Nodes.Count < 1)) {
                return;
            }
            TreeNode node = this.treeViewMaterial.Nodes[0];
            if ((node != null)) {
                // Sizes the popup to the root row plus one row per direct child, plus 4 pixels;
                // e.g. ItemHeight 16 with 5 children gives 16*6+4 = 100.
                this.treeViewMaterial.Height = ((this.treeViewMaterial.ItemHeight * (node.Nodes.Count + 1)) 
                            + 4);
            }
        }
        private void popupContainerMaterial_Opened(object sender, EventArgs e) {
            // Like Opening, this handler does nothing when the tree is empty.
            if ((this.treeViewMaterial.Nodes.Count < 1)) {
                return;
            }
            TreeNode node = this.treeViewMaterial.Nodes[0];
            // The root is expanded on every open so that its first level is visible.
            if (!node.IsExpanded) {
                node.Expand();
            }
            if ((this.lastSelectedNode != null)) {
                this.treeViewMaterial.SelectedNode = this.lastSelectedNode;
            }
            else {
                // Node keys equal their text (see CreateTreeNode), so this searches all levels by
                // the material's name and selects the first match when names repeat.
                TreeNode[] foundNodes = this.treeViewMaterial.Nodes.Find(this.Material.Name, true);
                if (((foundNodes != null) 
                            && (foundNodes.Length != 0))) {
                    this.treeViewMaterial.SelectedNode = foundNodes[0];
                }
            }
            if (!this.treeViewMaterial.Focused) {
                bool b = this.treeViewMaterial.Focus();
            }
        }
        private void buttonMaterial_Click(object sender, EventArgs e) {
            // The visualisation material is loaded lazily before the dialog needs it.
            if ((this.Material.VisuMaterial == null)) {
                this.Material.LoadVisuMaterial();
            }
            // Only an OK result refreshes the caption and raises MaterialChanged; the dialog edits
            // the material held in the current slot.
            if ((this.Material.ShowDialog(Brivelin.CyCore.Application.MDIWindow) == DialogResult.OK)) {
                this.buttonMaterial.Text = this.Material.Name;
                this.FireMaterialChanged(null);
            }
        }
        private void treeViewMaterial_DoubleClick(object sender, System.EventArgs e) {
            // Selection already happened on the mouse-down of the first click, so a double click
            // only closes the popup.
            this.popupContainerMaterial.Close();
        }

        private void treeViewMaterial_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e) {
            // A single click on any node both selects and applies it; clicks on empty space are
            // ignored.
            TreeNode hittedNode = this.treeViewMaterial.GetNodeAt(e.Location);
            if (hittedNode != null) {
                this.treeViewMaterial.SelectedNode = hittedNode;
                this.ApplySelectedMaterial();
            }
        }

        private void treeViewMaterial_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e) {
            if ((e.KeyCode == Keys.Escape)) {
                this.popupContainerMaterial.Close();
            }
        }
        
        /// <summary>
        /// 鄋erwacht, wenn das Material ge鋗dert wird.
        /// </summary>
        protected virtual void FireMaterialChanged(System.EventArgs e) {
            // Handlers receive this control as sender; callers in this file pass null as the event
            // arguments.
            if ((this.EventMaterialChanged != null)) {
                this.EventMaterialChanged(this, e);
            }
        }
        #endregion
        #region private Methods
        private void FillTreeView() {
            if ((this.treeViewMaterial == null)) {
                return;
            }
            this.treeViewMaterial.Nodes.Clear();
            // The database root becomes the single top-level node, which is why the popup handlers
            // only look at Nodes[0].
            TreeNode root = this.CreateTreeNode(AECManager.MaterialDatabase.Root.Name, AECManager.MaterialDatabase.Root);
            int i = this.treeViewMaterial.Nodes.Add(root);
            this.AddCategoryNodes(root, AECManager.MaterialDatabase.Root);
            root.Expand();
        }
        private void AddCategoryNodes(TreeNode parentNode, AECMaterialCategory category) {
            // Recurses depth-first and adds a category's subcategories before its own materials,
            // so each node shows subfolders above material entries.
            IAECMaterialCategoryEnumerator categoryEnumerator = category.Children.GetEnumerator();
            try {
                while (categoryEnumerator.MoveNext()) {
                    AECMaterialCategory childCategory = categoryEnumerator.Current;
                    TreeNode childNode = this.CreateTreeNode(childCategory.Name, childCategory);
                    parentNode.Nodes.Add(childNode);
                    this.AddCategoryNodes(childNode, childCategory);
                }
            }
            finally {
                // The enumerator is disposed only if it implements IDisposable.
                IDisposable d = (categoryEnumerator as IDisposable);
                if ((d != null)) {
                    d.Dispose();
                }
            }
            IAECMaterialEnumerator materialEnumerator = category.Materials.GetEnumerator();
            try {
                while (materialEnumerator.MoveNext()) {
                    AECMaterial material = ((AECMaterial)(materialEnumerator.Current));
                    TreeNode materialNode = this.CreateTreeNode(material.Name, material);
                    int i = parentNode.Nodes.Add(materialNode);
                }
            }
            finally {
                IDisposable d = (materialEnumerator as IDisposable);
                if ((d != null)) {
                    d.Dispose();
                }
            }
        }
        private void ApplySelectedMaterial() {
            if ((this.treeViewMaterial.SelectedNode != null)) {
                // Re-applying the node that is already applied is a no-op, so clicking the same
                // node again neither reloads nor raises the event.
                if ((this.treeViewMaterial.SelectedNode == this.lastSelectedNode)) {
                    return;
                }
                // Category nodes carry an AECMaterialCategory in Tag, so this cast leaves them
                // unselectable.
                AECMaterial newMaterial = this.treeViewMaterial.SelectedNode.Tag as AECMaterial;
                if ((newMaterial != null)) {
                    // The old entry's visualisation index is read before the old entry is
                    // disposed, then transferred to a fresh clone. The database material itself
                    // never enters the list.
                    int oldVisuIndex = this.materialList[this.materialIndex].VisuMaterialIndex;
                    ((IDisposable)this.materialList[this.materialIndex]).Dispose();
                    newMaterial = ((AECMaterial)(newMaterial.Clone()));
                    newMaterial.LoadVisuMaterial();
                    newMaterial.SetVisuMaterialIndex(oldVisuIndex);
                    this.materialList[this.materialIndex] = newMaterial;
                    this.buttonMaterial.Text = newMaterial.Name;
                    this.lastSelectedNode = this.treeViewMaterial.SelectedNode;
                    this.popupContainerMaterial.Close();
                    this.FireMaterialChanged(null);
                }
            }
        }
        /// <summary>
        /// Name is set to the text so that Nodes.Find in the Opened handler can match by material
        /// name; Tag holds the category or material that the node stands for.
        /// </summary>
        private TreeNode CreateTreeNode(string nodeText, object nodeData) {
            return new TreeNode(nodeText) {
                Name = nodeText,
                Tag = nodeData,
            };
        }
        #endregion
        /// <summary>
        /// Creates the button and the popup container, applies localized resources and wires the
        /// Click, Opening and Opened handlers. The tree view is attached later in the constructor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AECMaterialSelector));
            this.buttonMaterial = new Infragistics.Win.Misc.UltraDropDownButton();
            this.popupContainerMaterial = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
            this.SuspendLayout();
            // 
            // buttonMaterial
            // 
            resources.ApplyResources(this.buttonMaterial, "buttonMaterial");
            this.buttonMaterial.Name = "buttonMaterial";
            this.buttonMaterial.Click += new System.EventHandler(this.buttonMaterial_Click);
            // 
            // popupContainerMaterial
            // 
            this.popupContainerMaterial.Opened += new System.EventHandler(this.popupContainerMaterial_Opened);
            this.popupContainerMaterial.Opening += new System.ComponentModel.CancelEventHandler(this.popupContainerMaterial_Opening);
            // 
            // AECMaterialSelector
            // 
            this.Controls.Add(this.buttonMaterial);
            this.Name = "AECMaterialSelector";
            resources.ApplyResources(this, "$this");
            this.ResumeLayout(false);
        }
    }
}
