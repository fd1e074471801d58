/*
 * Shows a material database as a tree of categories and materials and lets the user add, rename,
 * remove, copy, paste and edit materials and attach a visualisation file to them. InitializeTree
 * fills the tree recursively from a root category, keeping only the categories whose user flag
 * matches. Below the root, each node's Tag holds its model object, its Key holds the full prefixed
 * name and its Text the name with the prefix stripped. Event handlers act on the tree's active or
 * selected node and change both the tree and the model collections. Afterwards
 * UpdateVisuMaterialLabel recomputes which buttons are enabled. Entering the admin password
 * unlocks editing of non-user categories and the copy command, and the copy buffer is announced
 * through OnCopyMaterialCreated.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI;
using Brivelin.PrilaZo;
using Brivelin.CyCore;

namespace Brivelin.CyAEC.Materials
{
    /// <summary>
    /// Holds the tree, three button groups, a status label and one context menu; button and menu
    /// enabling is recomputed from the active node rather than stored.
    /// </summary>
    public class AECMaterialDataBaseControl : UserControl
    {
        #region CLASSCONSTRUCTION

        /// <summary>
        /// Designer controls are built first, because the property setters below and every handler
        /// use them. Admin mode and the copy command start off, so only user categories can be
        /// edited until the password is entered.
        /// </summary>
        public AECMaterialDataBaseControl()
        {
            InitializeComponent();

            IsAdmin = false;
            AllowMaterialCopyCommand = false;

        }

        #endregion

        #region EVENTS

        /// <summary>
        /// Raised by SetCopyMat each time the copy buffer is set or cleared; the argument carries
        /// this control and the new buffer, which is null after a clear.
        /// </summary>
        public event EventHandler<AECMaterialEventArgs> OnCopyMaterialCreated;

        #endregion

        #region CONSTANTS

        private const string copyMaterialName = "Material123456";
        /// <summary>
        /// Static, so it is read once when the type is first used and shared by every instance;
        /// EnterAdministratorPassword compares the typed text against it with an exact,
        /// case-sensitive Equals.
        /// </summary>
        private static readonly string adminPassword = GlobalConfig.GetExeConfigValue("MaterialAdminPassword", "ADMIN_PASSWORD");
        /// <summary>
        /// SetImageLabel shows this when the active node is a material with no visualisation file.
        /// </summary>
        private static string noMaterialStatusText = Properties.Resources.outsideProjectMaterial;
        /// <summary>
        /// SetImageLabel shows this when no material is active, and also after an error while
        /// building the label.
        /// </summary>
        private static string noMaterialSelStatusText = Properties.Resources.noMaterialSelected;

        #endregion

        #region FIELDS

        /// <summary>
        /// Copy buffer; it is set only through SetCopyMat (or the public CopyMaterial setter) and
        /// holds an AECMaterial built from the copied one, not the tree's instance. Null disables
        /// paste in both the buttons and the menu.
        /// </summary>
        private AECMaterial copyMaterial;
        /// <summary>
        /// Set by InitializeTree; it selects which categories DoFill shows and is passed to every
        /// AddPrefix and StripPrefix decision when keys are built.
        /// </summary>
        private Boolean isUser;
        private Boolean matCopyCmd;
        /// <summary>
        /// Becomes true after a correct password; nothing in this class sets it back to false.
        /// </summary>
        private Boolean isAdmin;

        private System.ComponentModel.IContainer components = null;
        private Infragistics.Win.UltraWinTree.UltraTree database;
        private Infragistics.Win.Misc.UltraButton mAdmin;
        private Infragistics.Win.Misc.UltraGroupBox groupMaterial;
        private Infragistics.Win.Misc.UltraButton buttonMatPaste;
        private Infragistics.Win.Misc.UltraButton buttonMatCopy;
        private Infragistics.Win.Misc.UltraButton buttonMatNew;
        private Infragistics.Win.Misc.UltraButton buttonMatChange;
        private Infragistics.Win.Misc.UltraButton buttonMatRemove;
        private Infragistics.Win.Misc.UltraGroupBox groupCategory;
        private Infragistics.Win.Misc.UltraButton buttonCatNew;
        private Infragistics.Win.Misc.UltraButton buttonRenameCat;
        private Infragistics.Win.Misc.UltraButton buttonCatRemove;
        private Infragistics.Win.Misc.UltraGroupBox groupVisu;
        private System.Windows.Forms.Label statusText;
        private Infragistics.Win.Misc.UltraButton buttonSetVisu;
        private Infragistics.Win.Misc.UltraButton buttonCheckMats;
        private Infragistics.Win.Misc.UltraButton buttonRemoveVisu;
        private System.Windows.Forms.ContextMenuStrip copyMaterialContextMenu;
        private System.Windows.Forms.ToolStripMenuItem menuItemRename;
        private System.Windows.Forms.ToolStripMenuItem menuItemNewCategory;
        private System.Windows.Forms.ToolStripMenuItem menuItemRemoveCategory;
        private System.Windows.Forms.ToolStripSeparator menuSeparator1;
        private System.Windows.Forms.ToolStripMenuItem menuItemChange;
        private System.Windows.Forms.ToolStripMenuItem menuItemNewMaterial;
        private System.Windows.Forms.ToolStripMenuItem menuItemRemove;
        private System.Windows.Forms.ToolStripMenuItem menuItemCopy;
        private System.Windows.Forms.ToolStripMenuItem menuItemPaste;
        private System.Windows.Forms.ToolStripSeparator menuSeparator2;
        private System.Windows.Forms.ToolStripMenuItem menuItemSetVisualisation;
        private System.Windows.Forms.ToolStripMenuItem menuItemRemoveVisu;
        private Infragistics.Win.Misc.UltraPanel mainPanel;
        private Infragistics.Win.Misc.UltraLabel titleLabel;

        #endregion

        #region PROPERTIES

        /// <summary>
        /// Passes straight through to the admin button's visibility; hiding the button does not
        /// change IsAdmin.
        /// </summary>
        [Description("gibt an ob der Administrator-Button sichtbar ist, oder legt dieses fest")]
        [Browsable(true)]
        public Boolean ShowAdmin
        {
            get { return mAdmin.Visible; }
            set { mAdmin.Visible = value; }
        }

        /// <summary>
        /// When false, OnCopyMaterial and OnPasteMaterial return at once; when true, the copy
        /// button and menu item are enabled for every material, whatever the user's edit rights.
        /// </summary>
        [Description("gibt an ob der Kopie-Befehl f. ein Material durchgeführt werden kann, oder legt dieses fest")]
        [Browsable(true)]
        public Boolean AllowMaterialCopyCommand
        {
            get { return matCopyCmd; }
            set { matCopyCmd = value; }
        }

        /// <summary>
        /// Zugriff auf den Datenbaum
        /// </summary>
        public UltraTree DatabaseTree
        {
            // Callers that change nodes through this tree must keep each node's Tag, Key and Text
            // consistent with the model, as the handlers here do.
            get { return database; }
        }

        private Boolean IsAdmin
        {
            get { return isAdmin; }
            set { isAdmin = value; }
        }

        public Boolean IsUser
        {
            // Only InitializeTree sets the backing field.
            get { return isUser; }
        }


        public AECMaterial CopyMaterial
        {
            get { return copyMaterial; }
            // Assigns the buffer directly and, unlike SetCopyMat, raises no OnCopyMaterialCreated
            // and adds no prefix.
            set { copyMaterial = value; }
        }

        #endregion

        #region PUBLIC METHODS

        /// <summary>
        /// Rebuilds the whole tree, so call it again whenever the model changes outside this
        /// control. The root is added whatever its user flag is; DoFill filters only its
        /// descendants.
        /// </summary>
        public void InitializeTree(AECMaterialCategory rootCategory, Boolean isUser)
        {
            // The field is set before DoFill because later prefix handling in every handler reads
            // this field, not the parameter.
            this.isUser = isUser; 
            database.Nodes.Clear();
        
            String name = Properties.Resources.materialCategory;
            // The root's key is the category name as stored, while its visible text is the
            // resource caption instead of the name.
            UltraTreeNode node = new UltraTreeNode(rootCategory.Name, name);
            node.Tag = rootCategory;
            database.Nodes.Add(node);
            DoFill(node,rootCategory, isUser);
            // The root starts expanded and selected, so the first screen shows its top-level
            // entries.
            node.Expanded = true;
            node.Selected = true;
            
        }

        #endregion

        #region EVENT HANLING

        /// <summary>
        /// Wired to the tree's DoubleClick event, so a double-click opens the editor for the first
        /// selected material.
        /// </summary>
        private void OnDataBase_Click(Object sender, EventArgs e)
        {
            DoChanges();
        }

        /// <summary>
        /// Right-click only: it selects and activates the node under the cursor, works out which
        /// category governs the edit rights, sets both the buttons and the menu items, and then
        /// shows the menu at the click point. A click on empty space or on an untagged node shows
        /// no menu.
        /// </summary>
        private void OnMouseDownDataBase(object sender, MouseEventArgs e)
        {
            try
            {
                if (e.Button != MouseButtons.Right)
                    return;

                UltraTreeNode clickedNode = database.GetNodeFromPoint(e.X, e.Y);
                if (clickedNode == null)
                    return;

                if (clickedNode.Tag == null)
                    return;


                clickedNode.Selected = true;
                // ActiveNode is set explicitly because the menu handlers read ActiveNode, not the
                // selection.
                database.ActiveNode = clickedNode;
                database.Refresh();

                AECMaterialCategory cat = null;
                Boolean isCategory = false;

                // For a material, its parent category decides the rights; for a category, the
                // category itself decides them.
                if (clickedNode.Tag is AECMaterial)
                {
                    cat = clickedNode.Parent.Tag as AECMaterialCategory;
                    isCategory = false;
                }
                if (clickedNode.Tag is AECMaterialCategory)
                {
                    cat = clickedNode.Tag as AECMaterialCategory;
                    isCategory = true;
                }

                // This is true for an admin or for a user category, and it drives both the button
                // and menu enabling below.
                Boolean userAction = IsUserAction(cat);

                SetCategoryMenus(isCategory, userAction);
                SetMaterialMenus(isCategory, userAction);

                copyMaterialContextMenu.Show(database, new Point(e.X, e.Y));
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Each selection change recomputes the button enabling and the status label for the new
        /// active node.
        /// </summary>
        private void OnAfterSelect(Object sender, SelectEventArgs e)
        {
            UpdateVisuMaterialLabel();
        }

        private void OnAfterActivate(object sender, NodeEventArgs e)
        {
             
        }

        /// <summary>
        /// The check dialog receives the whole tree control and runs modally over the main MDI
        /// window.
        /// </summary>
        private void OnCheck(Object sender, EventArgs e)
        {
            try
            {
                CheckMaterialsDialog check = new CheckMaterialsDialog(database);
                check.ShowDialog(CyCore.Application.MDIWindow);
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Wired to buttonCatNew and menuItemNewCategory. CanRenameMat gates on edit rights, and
        /// RenameCategory then adds a new child category under the active category, prefilled with
        /// the resource default name.
        /// </summary>
        private void OnRenameCat(Object sender, EventArgs e)
        {
            try
            {
                if (database == null)
                    return;

                Infragistics.Win.UltraWinTree.UltraTreeNode treeNode = database.ActiveNode;
                if (treeNode == null)
                    return;

                if (CanRenameMat(treeNode))
                {
                    RenameCategory(treeNode, Properties.Resources.categoryName);
                }
            }
            catch (Exception err)
            {
                Logging.Log(this, err.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Wired to buttonRenameCat and menuItemRename. The node's current text is passed as the
        /// starting value, and RenameMaterial requires the node to have a category parent.
        /// </summary>
        private void OnRenameMat(Object sender, EventArgs e)
        {
            try
            {
                if (database == null)
                    return;

                Infragistics.Win.UltraWinTree.UltraTreeNode treeNode = database.ActiveNode;
                if (treeNode == null)
                    return;

                if (CanRenameMat(treeNode))
                {
                    RenameMaterial(treeNode, treeNode.Text);
                }
            }
            catch (Exception err)
            {
                Logging.Log(this, err.StackTrace, LoggingType.Error);
            }
        }


        /// <summary>
        /// It removes a non-root category; the root has no parent, so it cannot be removed here. On
        /// Yes, the category leaves its parent's Children and the tree together, so the model and
        /// the view stay in step.
        /// </summary>
        private void OnRemoveCategory(Object sender, EventArgs e)
        {
            try
            {
                Infragistics.Win.UltraWinTree.UltraTreeNode treeNode = database.ActiveNode;

                if (treeNode == null || treeNode.Tag == null)
                    return;

                if (treeNode.Tag is AECMaterialCategory && treeNode.Parent != null)
                {
                    if (treeNode.Parent.Tag != null)
                    {

                        if (treeNode.Parent.Tag is AECMaterialCategory)
                        {
                            AECMaterialCategory cat = treeNode.Tag as AECMaterialCategory;
                            AECMaterialCategory parentCat = treeNode.Parent.Tag as AECMaterialCategory;

                            String infoMessage = String.Format(Properties.Resources.removeCategoryQuestion, treeNode.Text);
                            String infoCaption = Properties.Resources.removeCategory;

                            if (AECMaterialDataBaseControl.AskQuestionMessageBox(infoMessage, infoCaption) == DialogResult.Yes)
                            {
                                parentCat.Children.Remove(cat);

                                treeNode.Remove();
                                // The buffer is cleared on every category removal, whether or not
                                // the copied material came from it, and subscribers are notified.
                                SetCopyMat(null);

                                database.Refresh();

                                UpdateVisuMaterialLabel();
                            }
                        }
                    }
                }
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
        }


        /// <summary>
        /// Wired to buttonMatNew and menuItemNewMaterial; it creates a new material under the
        /// active node, starting from the resource default name.
        /// </summary>
        private void OnNewCategory_Click(Object sender, EventArgs e)
        {
            try
            {
                String newText = Properties.Resources.newMaterial;

                CreateNewMaterial(database.ActiveNode, newText);
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Wired to buttonMatChange and menuItemChange; it uses the same editor flow as a
        /// double-click.
        /// </summary>
        private void OnChangeMaterial(Object sender, EventArgs e)
        {
            DoChanges();
        }

        private void OnRemoveMat(Object sender, EventArgs e)
        {
            try
            {
                Infragistics.Win.UltraWinTree.UltraTreeNode treeNode = database.ActiveNode;

                // AnalyzeMatTreeNode guarantees that the node is a material under a category, so
                // the two casts below cannot yield null.
                if (!AnalyzeMatTreeNode(treeNode))
                {
                    return;
                }

                AECMaterialCategory cat = treeNode.Parent.Tag as AECMaterialCategory;
                AECMaterial mat = treeNode.Tag as AECMaterial;

                String infoMessage = String.Format(Properties.Resources.removeMaterialQuestion, treeNode.Text);
                String infoCaption = Properties.Resources.removeMaterialCaption;

                if (AECMaterialDataBaseControl.AskQuestionMessageBox(infoMessage, infoCaption) == DialogResult.Yes)
                {
                    // The buffer is cleared before the model and the node are removed, so
                    // subscribers see the clear even if a later step throws.
                    SetCopyMat(null);
                    cat.Materials.Remove(mat);
                    treeNode.Remove();
                }
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// It stores a copy of the active material through SetCopyMat and ignores categories and
        /// empty nodes. Button enabling is not refreshed here, so paste becomes available at the
        /// next selection or right-click.
        /// </summary>
        private void OnCopyMaterial(Object sender, EventArgs e)
        {
            if (!AllowMaterialCopyCommand)
                return;

            try
            {
                if (database.ActiveNode == null)
                    return;
           
                if (database.ActiveNode.Tag == null)
                    return;

                if (database.ActiveNode.Tag is AECMaterial)
                {
                    SetCopyMat(database.ActiveNode.Tag as AECMaterial);
                }
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Pastes only into the active category and picks a key that no node in the whole tree uses
        /// yet. The first candidate formats copyPastedMaterial with an empty infix; if that key
        /// exists, the infix becomes infixCount3 with 1, then 2, and so on. After 10000 tries it
        /// returns without pasting.
        /// </summary>
        private void OnPasteMaterial(Object sender, EventArgs e)
        {
            if (!AllowMaterialCopyCommand)
                return;

            try
            {
                if (CopyMaterial == null)
                {
                
                    AECMaterialDataBaseControl.ShowInformationMessageBox(Properties.Resources.noMaterialToCopy,Properties.Resources.copyMaterial);
                    return;
                }

                Infragistics.Win.UltraWinTree.UltraTreeNode curNode = database.ActiveNode;

                if (curNode == null)
                    return;

                if (curNode.Tag == null)
                    return;

                if (!(curNode.Tag is AECMaterialCategory))
                    return;

                // CopyMaterial.Name already carries a prefix from SetCopyMat, so it is stripped
                // before formatting and then re-prefixed for the current mode.
                String name = AECMaterialDatabase.AddPrefix(String.Format(Properties.Resources.copyPastedMaterial, String.Empty, AECMaterialDatabase.StripPrefix(CopyMaterial.Name)),isUser);

                String origName = AECMaterialDatabase.StripPrefix(CopyMaterial.Name);
                Int32 iCount = 1;

                while (database.GetNodeByKey(name) != null)
                {
                    name = String.Format(Properties.Resources.copyPastedMaterial,
                                    String.Format(Properties.Resources.infixCount3, iCount.ToString()),
                                    origName);

                    name = AECMaterialDatabase.AddPrefix(name, isUser);
                    iCount++;
                    // Vermeidung einer Endlosschleife

                    if (iCount > 10000)
                        return;
                }
                // The new material is built from the buffer with the unique key as its name, so
                // repeated pastes from one buffer give separate materials.
                AECMaterial mat = new AECMaterial(CopyMaterial, name);
                // Key is the prefixed name and Text the stripped one, matching the nodes DoFill
                // creates.
                UltraTreeNode newMat = new UltraTreeNode(mat.Name,AECMaterialDatabase.StripPrefix(mat.Name));
                newMat.Tag = mat;
                curNode.Nodes.Add(newMat);

                // A collapsed category is expanded so the pasted node is visible before
                // BringIntoView scrolls to it.
                if (!curNode.Expanded)
                    curNode.ExpandAll(ExpandAllType.OnlyNodesWithChildren);


                newMat.BringIntoView();

                // The model is updated after the tree, and the label refresh then recomputes the
                // buttons for the unchanged active category.
                Int32 index = (curNode.Tag as AECMaterialCategory).Materials.Add(mat);
                UpdateVisuMaterialLabel();
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
        }

        private void OnVisuFile_Click(Object sender, EventArgs e)
        {
            try
            {
                // The label refresh runs even when the dialog is cancelled; it simply shows the
                // unchanged file.
                SetMaterialPictureFile();
                UpdateVisuMaterialLabel();
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
        }

        private void OnRemoveVisuFile_Click(Object sender, EventArgs e)
        {
            // The label is refreshed only when the user confirmed and the file was cleared.
            if(RemoveSelectedPictureFile())
                UpdateVisuMaterialLabel();
        }

        private void OnAdmin(Object sender, System.EventArgs e)
        {
            // The password prompt starts with the resource placeholder text in its edit box.
            EnterAdministratorPassword(Properties.Resources.passwordInitialText);
        }

        #endregion

        #region PROTECTED METHODS

        /// <summary>
        /// The components container owns the context menu, so disposing it here frees the menu
        /// together with the control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region PRIVATE METHODS

        /// <summary>
        /// Depth-first fill: subcategories come first, and only those whose IsUserMaterial matches
        /// the mode are added, each with its whole subtree. A skipped category hides everything
        /// below it, including nested matching categories. Materials follow, and each try/catch
        /// logs a failing entry and continues with the next.
        /// </summary>
        private void DoFill(UltraTreeNode parentNode, AECMaterialCategory parentCategory, Boolean isUser)
        {

            foreach (AECMaterialCategory category in parentCategory.Children)
            {
                try
                {
                    String text = AECMaterialDatabase.StripPrefix(category.Name);
                    if (category.IsUserMaterial == isUser)
                    {
                        UltraTreeNode newCategoryNode = new UltraTreeNode(category.Name, text);
                        newCategoryNode.Tag = category;
                        Int32 index = parentNode.Nodes.Add(newCategoryNode);
                        DoFill(newCategoryNode, category, isUser);
                    }
                }
                catch (Exception ex)
                {
                    Logging.Log(this, Properties.Resources.exAddCat, ex, LoggingType.Error);
                }
            }

            foreach (AECMaterial material in parentCategory.Materials)
            {
                try
                {
                    String text = AECMaterialDatabase.StripPrefix(material.Name);
                    // Materials are filtered by their parent category's flag, not their own, so
                    // all materials of a shown category appear; root materials appear only if the
                    // root's flag matches.
                    if (parentCategory.IsUserMaterial == isUser)
                    {
                        UltraTreeNode newMaterialNode = new UltraTreeNode(material.Name, text);
                        newMaterialNode.Tag = material;
                        parentNode.Nodes.Add(newMaterialNode);
                    }
                }
                catch (Exception ex)
                {
                    Logging.Log(this, Properties.Resources.exAddMat, ex, LoggingType.Error);
                }
            }
        }


        /// <summary>
        /// Edits the first selected material in its own dialog, provided the user may change its
        /// category. The stored name carries a prefix; in user mode the prefix is stripped so the
        /// dialog shows the bare name, and every exit path below puts a prefix back. Categories and
        /// an empty selection are ignored.
        /// </summary>
        private void DoChanges()
        {
            if (database.SelectedNodes.Count > 0)
            {
                Infragistics.Win.UltraWinTree.UltraTreeNode treeNode = database.SelectedNodes[0];

                if (CanRenameMat(treeNode))
                {
                    if (treeNode.Tag != null && treeNode.Tag is AECMaterial)
                    {
                        AECMaterial material = treeNode.Tag as AECMaterial;
                        if (isUser)
                            material.Name = AECMaterialDatabase.StripPrefix(material.Name);
                        // The snapshot is taken after the strip, so the name comparison and the
                        // rollback below use the bare name.
                        AECMaterial oldMaterial = new AECMaterial(material);

                        if (material.ShowDialog(CyCore.Application.MDIWindow) == DialogResult.OK)
                        {
                            String key = AECMaterialDatabase.AddPrefix(material.Name, isUser);
                            // The comparison ignores case: renaming "Brick" to "brick" counts as
                            // unchanged, so only the prefixed name is restored and the node keeps
                            // its old text.
                            if (!material.Name.ToLower().Equals(oldMaterial.Name.ToLower()))
                            {
                                // A new name is accepted only if no node in the tree already has
                                // its prefixed key. The node text, the node key and the model name
                                // are then updated together.
                                if (database.GetNodeByKey(key) == null)
                                {
                                    treeNode.Text = material.Name;
                                    treeNode.Key = key;
                                    material.Name = key;
                                }
                                else
                                {
                                    // On a clash, the dialog's changes are rolled back to the
                                    // snapshot.
                                    material.CopyValuesFrom(oldMaterial);

                                    // wegen der obigen Operation hat sich der Name des Materials wieder geändert
                                    // und muss wieder angepasst werden
                                    material.Name = AECMaterialDatabase.AddPrefix(material.Name, isUser);

                                    String errText = Properties.Resources.matNameError;
                                    String errCaption = Properties.Resources.matNameErrorCaption;
                                    ShowInformationMessageBox(errText, errCaption);
                                    // It reopens the editor with the restored values; each further
                                    // clash nests another call until the name is unique or the
                                    // user cancels.
                                    DoChanges();
                                    
                                }
                            }
                            else
                            {
                                material.Name = key;
                            }
                        }
                        else
                        {
                            // On Cancel, the prefix stripped before the dialog is restored.
                            material.Name = AECMaterialDatabase.AddPrefix(material.Name, isUser);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns true only when the node is a material whose parent node is tagged with a
        /// category; OnRemoveMat relies on this before its casts.
        /// </summary>
        private Boolean AnalyzeMatTreeNode(UltraTreeNode treeNode)
        {
            Boolean hasPrefix = true;

            if (treeNode == null)
                hasPrefix = false;
            else if (treeNode.Tag == null)
                hasPrefix = false;
            else if (!(treeNode.Tag is AECMaterial))
                hasPrefix = false;
            else if (treeNode.Parent == null)
                hasPrefix = false;
            else if (treeNode.Parent.Tag == null)
                hasPrefix = false;
            else if (!(treeNode.Parent.Tag is AECMaterialCategory))
                hasPrefix = false;

            return hasPrefix;
        }

        /// <summary>
        /// Edit rights for a node: the governing category is the node itself or, for a material,
        /// its parent. The result is true when admin mode is on or that category is a user
        /// category. A null Tag, or a material without a category parent, gives false; the node
        /// itself must not be null.
        /// </summary>
        private Boolean CanRenameMat(UltraTreeNode treeNode)
        {
            Boolean canRename = false;

            if (treeNode.Tag != null)
            {
                AECMaterialCategory cat = null;

                if (treeNode.Tag is AECMaterialCategory)
                {
                    cat = treeNode.Tag as AECMaterialCategory;
                }
                else if (treeNode.Tag is AECMaterial && treeNode.Parent != null)
                {
                    if (treeNode.Parent.Tag != null)
                    {
                        cat = treeNode.Parent.Tag as AECMaterialCategory;
                    }
                }

                if (cat != null)
                {
                    if (IsAdmin || cat.IsUserMaterial)
                        canRename = true;
                }
            }

            return canRename;
        }

        /// <summary>
        /// The result equals IsAdmin || category.IsUserMaterial. For example, a non-admin on a
        /// non-user category gets false and admin mode gets true. The category is read first, so it
        /// must not be null.
        /// </summary>
        private Boolean IsUserAction(AECMaterialCategory category)
        {
            Boolean isUserAction = false;

            if (category.IsUserMaterial && !IsAdmin)
            {
                isUserAction = true;
            }
            else if (IsAdmin)
            {
                isUserAction = true;
            }
            else
            {
                isUserAction = false;
            }

            return isUserAction;
        }

        /// <summary>
        /// Recomputes button enabling for the active node, but not the context menu, which is set
        /// on right-click. The finally block updates the status label even with no active node or
        /// after an error.
        /// </summary>
        private void UpdateVisuMaterialLabel()
        {
            try
            {
                Infragistics.Win.UltraWinTree.UltraTreeNode treeNode = database.ActiveNode;
                if (treeNode != null && treeNode.Tag != null)
                {
                    if (treeNode.Tag is AECMaterial)
                    {
                        // A material's parent node is taken to be a category, as DoFill, paste and
                        // CreateNewMaterial build it.
                        AECMaterialCategory cat = treeNode.Parent.Tag as AECMaterialCategory;
                        Boolean userAction = IsUserAction(cat);

                        SetCategoryMenus(false, userAction);
                    }

                    if (treeNode.Tag is AECMaterialCategory)
                    {
                        AECMaterialCategory cat = treeNode.Tag as AECMaterialCategory;
                        Boolean userAction = IsUserAction(cat);

                        SetCategoryMenus(true, userAction);
                    }
                }
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
            finally
            {
                SetImageLabel();
            }
        }

 
        /// <summary>
        /// It acts only when the active node is a material; for a category or no node, nothing
        /// happens.
        /// </summary>
        private void SetMaterialPictureFile()
        {
            try
            {
                UltraTreeNode activeNode = database.ActiveNode;

                if (activeNode != null)
                {
                    if (activeNode.Tag is AECMaterial)
                    {
                        AECMaterial material = activeNode.Tag as AECMaterial;
                        OpenMaterialFileDialog(material);
                    }
                }
                
   
              }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
        }

        private void OpenMaterialFileDialog(AECMaterial material)
        {
            try
            {
                if (material == null)
                    return;

                // Material (the build's CyDaf has no paths): AECMaterial and the check read the file by its paths.
                Brivelin.PrilaZo.IO.LoaderList lc = IOManager.IORegistry[CyFileType.Material].Loaders;

                CyOpenFileDialog laodDlg = new CyOpenFileDialog(CyFileType.Material,lc);
                laodDlg.Text = Properties.Resources.chooseVisualisationFile;
                // The stored relative path is turned into an absolute one against the material
                // default paths, so the dialog opens at the current file.
                laodDlg.InitialFile = CyUtil.IO.IOManager.IORegistry[CyFileType.Material].DefaultPaths.GetAbsolutePath(material.VisuMaterialFile);
                


                if (laodDlg.ShowDialog(CyCore.Application.MDIWindow) == System.Windows.Forms.DialogResult.OK)
                {
       
                    // The chosen file is stored relative to the same default paths. A null result
                    // is stored as an empty string, which SetImageLabel shows as having no file.
                    string tmpPath = IOManager.IORegistry[CyFileType.Material].DefaultPaths.GetRelativePath(laodDlg.ChosenFile);

                    if (material != null)
                    {
                        material.VisuMaterialFile = (tmpPath == null ? String.Empty : tmpPath);
                    }
                }
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Returns true only when the active node is a material and the user confirmed clearing its
        /// file. No, a category, no active node or an exception all return false.
        /// </summary>
        private Boolean RemoveSelectedPictureFile()
        {
            try
            {
                Boolean retValue = false;
                UltraTreeNode activeNode = database.ActiveNode;

                if (activeNode != null)
                {
                    if (activeNode.Tag is AECMaterial)
                    {            
                        AECMaterial material = activeNode.Tag as AECMaterial;

                        String question = String.Format(Properties.Resources.matPictuteRemoveQuestion, activeNode.Text);
                        String caption = Properties.Resources.matImageRemove;

                        if (AECMaterialDataBaseControl.AskQuestionMessageBox(question,caption) == DialogResult.Yes)
                        {                            
                            material.VisuMaterialFile = String.Empty;
                            retValue = true;
                        }
                    }
                }
                return retValue;
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Three cases: a material with a file shows the file path, a material without one shows
        /// noMaterialStatusText, and anything else shows noMaterialSelStatusText.
        /// </summary>
        private void SetImageLabel()
        {
            try
            {
                if (database.ActiveNode != null && database.ActiveNode.Tag is AECMaterial)
                {
                    AECMaterial material = (database.ActiveNode.Tag as AECMaterial);
                    if (!String.IsNullOrEmpty(material.VisuMaterialFile))
                    {
                        statusText.Text = material.VisuMaterialFile;
                    }
                    else
                    {
                        statusText.Text = noMaterialStatusText;
                    }
                }
                else
                {
                    statusText.Text = noMaterialSelStatusText;
                }
            }
            catch (Exception er)
            {
                Logging.Log(this, er.StackTrace, LoggingType.Error);
                statusText.Text = noMaterialSelStatusText;
            }
        }

        /// <summary>
        /// Creates a new child category under the given category node; the node's own category is
        /// left unchanged. The dialog starts with oldCategoryName. If the prefixed key exists
        /// anywhere in the tree, a message is shown and the dialog reopens with the text just
        /// entered. Cancel does nothing.
        /// </summary>
        private void RenameCategory(Infragistics.Win.UltraWinTree.UltraTreeNode treeNode, String oldCategoryName)
        {
            if (treeNode.Tag == null || !(treeNode.Tag is AECMaterialCategory))
            {
                return;
            }

            EditTextDialog editDlg = GetEditDependOnParameter(Properties.Resources.renameCategory, Properties.Resources.categoryName,oldCategoryName);

            if (editDlg.ShowDialog(CyCore.Application.MDIWindow) == System.Windows.Forms.DialogResult.OK)
            {
                String newName = AECMaterialDatabase.AddPrefix(editDlg.CurrentValue, isUser);

                if (database.GetNodeByKey(newName) != null)
                {
                    String infotText = Properties.Resources.categoryExistMessage;
                    String caption = Properties.Resources.catExistMessageCaption;
                    ShowInformationMessageBox(infotText, caption);
                    // Each retry nests another call and shows the text the user last typed.
                    RenameCategory(treeNode, editDlg.CurrentValue);
                    return;
                }
                else
                {
                    AECMaterialCategory cat = treeNode.Tag as AECMaterialCategory;
                    UltraTreeNode newCategoryNode = new UltraTreeNode(newName, editDlg.CurrentValue);

                    // The category is created from the prefixed name, the same as the node key.
                    AECMaterialCategory newCategory = new AECMaterialCategory(newName,isUser);
                    newCategoryNode.Tag = newCategory;
                    
                    // The new category goes into both the tree and the parent's Children, and is
                    // then made active and selected, so the next action targets it.
                    Int32 index = treeNode.Nodes.Add(newCategoryNode);
                    Int32 index2 = cat.Children.Add(newCategory);
                    database.ActiveNode = newCategoryNode;
                    newCategoryNode.Selected = true;
                    database.Refresh();
                }
            }
        }

        /// <summary>
        /// Renames the node's material to an entered name; the node must sit under a category. An
        /// unchanged name, ignoring case, returns early, and a name whose prefixed key already
        /// exists shows a message and reopens the dialog with the entered text.
        /// </summary>
        private void RenameMaterial(Infragistics.Win.UltraWinTree.UltraTreeNode treeNode, String oldMaterialName)
        {
            if (treeNode.Parent == null || treeNode.Parent.Tag == null || !(treeNode.Parent.Tag is AECMaterialCategory))
            {
                return;
            }

            EditTextDialog editDlg = GetEditDependOnParameter(Properties.Resources.renameMaterial, Properties.Resources.categoryName, oldMaterialName);

            if (editDlg.ShowDialog(CyCore.Application.MDIWindow) == System.Windows.Forms.DialogResult.OK)
            {
                if (editDlg.CurrentValue.ToLower().Equals(oldMaterialName.ToLower()))
                    return;

                String newName = AECMaterialDatabase.AddPrefix(editDlg.CurrentValue, isUser);

                if (database.GetNodeByKey(newName) != null)
                {
                    String infotText = Properties.Resources.categoryExistMessage;
                    String caption = Properties.Resources.catExistMessageCaption;
                    ShowInformationMessageBox(infotText, caption);
                    RenameMaterial(treeNode, editDlg.CurrentValue);
                    return;
                }
                else
                {
                    AECMaterialCategory cat = treeNode.Parent.Tag as AECMaterialCategory;


                    // Node text takes the bare name and the key the prefixed one, matching DoFill.
                    treeNode.Text = editDlg.CurrentValue;
                    treeNode.Key = newName;

                    Int32 index = cat.Children.IndexOf(treeNode.Tag as AECMaterialCategory);
                    cat.Children[index].Name = newName;
                }
            }
        }
        /// <summary>
        /// Creates a material under a category node through its own edit dialog. On OK, the
        /// prefixed name must not be a key anywhere in the tree. On a clash, a fresh material is
        /// started with only the entered name carried over, so other values entered in the dialog
        /// are not kept.
        /// </summary>
        private void CreateNewMaterial(UltraTreeNode parentNode, String newText)
        {
            if (parentNode == null || !(parentNode.Tag is AECMaterialCategory))
            {
                return;
            }
            AECMaterial newMaterial = new AECMaterial(newText, false);

            if (newMaterial.ShowDialog(CyCore.Application.MDIWindow) == System.Windows.Forms.DialogResult.OK)
            {
                String newName = AECMaterialDatabase.AddPrefix(newMaterial.Name, isUser);

                if (database.GetNodeByKey(newName) == null)
                {
                    // The node is built before the name is changed, so its text is the bare name
                    // and its key the prefixed one; the model then stores the prefixed name too.
                    UltraTreeNode newMatNode = new UltraTreeNode(newName, newMaterial.Name);
                    newMatNode.Tag = newMaterial;
                    Int32 index = parentNode.Nodes.Add(newMatNode);
                    newMaterial.Name = newName;

                    // The parent is expanded so the new node is visible.
                    if (!parentNode.Expanded)
                        parentNode.ExpandAll(ExpandAllType.OnlyNodesWithChildren);

                    (parentNode.Tag as AECMaterialCategory).Materials.Add(newMaterial);
                }
                else
                {
                    String infotText = Properties.Resources.matNameError;
                    String caption = Properties.Resources.matExistMessageCaption;
                    ShowInformationMessageBox(infotText, caption);
                    CreateNewMaterial(parentNode, newMaterial.Name);
                }
               
            }

        }
        #endregion

        #region PASSWORD

        /// <summary>
        /// Prompts for the admin password, starting with the given text. A match turns admin mode
        /// on, allows copying and refreshes the buttons. A mismatch shows a message and reopens the
        /// prompt with what was typed. Cancel leaves the mode unchanged.
        /// </summary>
        private void EnterAdministratorPassword(String password)
        {
            EditTextDialog pswdDlg = GetEditDependOnParameter(Properties.Resources.adminPassword, Properties.Resources.password, password);

            if (pswdDlg.ShowDialog(CyCore.Application.MDIWindow) == System.Windows.Forms.DialogResult.OK)
            {
                if (pswdDlg.CurrentValue.Equals(adminPassword))
                {
                    IsAdmin = true;
                    // Unsubscribing means later clicks on the admin button do nothing, so the
                    // prompt cannot appear again once admin mode is on.
                    mAdmin.Click -= new System.EventHandler(OnAdmin);
                    AllowMaterialCopyCommand = true;

                    UpdateVisuMaterialLabel();
                }
                else
                {
                    String mesbText = Properties.Resources.wrongPasswordMsg;

                    String capText =  Properties.Resources.passwordFalse;
                    ShowInformationMessageBox(mesbText, capText);

                    EnterAdministratorPassword(pswdDlg.CurrentValue);
                }
            }
        }

        #endregion

        #region CONTEXTMENUTEXT

        /// <summary>
        /// Sets the context menu items. On a category, the category items and new material follow
        /// canChange, the material items are off, and paste needs both a buffer and canChange. On a
        /// material, the material items follow canChange and the category items and paste are off.
        /// </summary>
        private void SetMaterialMenus(bool isCategory, bool canChange)
        {
            if (isCategory)
            {
                menuItemNewCategory.Enabled = canChange;
                menuItemRemoveCategory.Enabled = canChange;
                menuItemRename.Enabled = canChange;
                menuItemNewMaterial.Enabled = canChange;

                menuItemRemove.Enabled = false;
                menuItemChange.Enabled = false;
                menuItemRemoveVisu.Enabled = false;
                menuItemSetVisualisation.Enabled = false;
                menuItemCopy.Enabled = false;

                if (copyMaterial == null)
                    menuItemPaste.Enabled = false;
                else
                    menuItemPaste.Enabled = canChange;
            }
            else
            {           
                menuItemNewMaterial.Enabled = false;
                menuItemRemove.Enabled = canChange;
                menuItemChange.Enabled = canChange;
                menuItemRemoveVisu.Enabled = canChange;
                menuItemSetVisualisation.Enabled = canChange;
                // Equals AllowMaterialCopyCommand || canChange; a non-admin on a non-user material
                // with the command off gets false.
                menuItemCopy.Enabled = AllowMaterialCopyCommand?true:canChange;

                menuItemPaste.Enabled = false;
                menuItemNewCategory.Enabled = false;
                menuItemRemoveCategory.Enabled = false;
                menuItemRename.Enabled = false;

            }
        }

        /// <summary>
        /// Sets the buttons by the same rules as SetMaterialMenus, with one difference: on a
        /// material, buttonCatNew still follows canChange.
        /// </summary>
        private void SetCategoryMenus(bool isCategory, bool canChange)
        {
            if (isCategory)
            {
                buttonCatRemove.Enabled = canChange;
                buttonRenameCat.Enabled = canChange;
                buttonCatNew.Enabled = canChange;
                buttonMatNew.Enabled = canChange;

                buttonMatRemove.Enabled = false;
                buttonMatChange.Enabled = false;
                buttonMatCopy.Enabled = false;
                buttonSetVisu.Enabled = false;
                buttonRemoveVisu.Enabled = false;
               

                if (copyMaterial == null)
                    buttonMatPaste.Enabled = false;
                else
                    buttonMatPaste.Enabled = canChange;
            }
            else
            {
                buttonCatRemove.Enabled = false;
                buttonRenameCat.Enabled = false;
                buttonCatNew.Enabled = canChange;
                buttonMatNew.Enabled = false;
                buttonMatRemove.Enabled = canChange;
                buttonMatChange.Enabled = canChange;

                // Copy is enabled whenever the copy command is allowed, whatever the edit rights.
                buttonMatCopy.Enabled = AllowMaterialCopyCommand ? true : canChange;
                buttonMatPaste.Enabled = false;
                buttonSetVisu.Enabled = canChange;
                buttonRemoveVisu.Enabled = canChange;
            }

        }

        #endregion

        #region PRIVATE SET VARIABLES
        
        /// <summary>
        /// Stores a new AECMaterial built from value under the name AddPrefix returns for the
        /// current mode, or clears the buffer for null. The event is raised in both cases.
        /// </summary>
        private void SetCopyMat(AECMaterial value)
        {
            if (value == null)
            {
                copyMaterial = null;
            }
            else
            {
                String tempName = AECMaterialDatabase.AddPrefix(value.Name, isUser);
                copyMaterial = new AECMaterial(value, tempName);
            }

            // It is checked for null because an event with no subscribers is a null delegate, and
            // invoking it would throw.
            if (OnCopyMaterialCreated != null)
                OnCopyMaterialCreated(this, new AECMaterialEventArgs(this,copyMaterial));
        }

        #endregion

        #region MESSAGEBOX

        /// <summary>
        /// Builds an edit dialog prefilled with editText; rename, create-category and password
        /// prompts all use it.
        /// </summary>
        private static EditTextDialog GetEditDependOnParameter(String title, String description, String editText)
        {
            EditTextDialog editDlg = new EditTextDialog(editText);
            editDlg.Title = title;
            editDlg.Description = description;
            return editDlg;
        }


        /// <summary>
        /// A Yes/No question, modal over the main MDI window; callers go ahead only on Yes.
        /// </summary>
        private static DialogResult AskQuestionMessageBox(String text, String info)
        {
            return System.Windows.Forms.MessageBox.Show(CyCore.Application.MDIWindow, text, info, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);
        }

        /// <summary>
        /// Informational OK box, modal over the main MDI window; its result is not used.
        /// </summary>
        private static void ShowInformationMessageBox(String text, String info)
        {
            System.Windows.Forms.DialogResult result = System.Windows.Forms.MessageBox.Show(CyCore.Application.MDIWindow, text, info, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
        }

        #endregion

        #region COMPONENT DESIGNER

        /// <summary>
        /// Designer setup: layout, texts and fonts come from the resource file, and the tree has a
        /// minimum size of 132 by 300. The wiring pairs buttonCatNew and menuItemNewCategory with
        /// OnRenameCat, buttonRenameCat and menuItemRename with OnRenameMat, and buttonMatNew and
        /// menuItemNewMaterial with OnNewCategory_Click. The context menu is created inside
        /// components, so Dispose frees it.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AECMaterialDataBaseControl));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            this.database = new Infragistics.Win.UltraWinTree.UltraTree();
            this.mAdmin = new Infragistics.Win.Misc.UltraButton();
            this.groupMaterial = new Infragistics.Win.Misc.UltraGroupBox();
            this.buttonMatPaste = new Infragistics.Win.Misc.UltraButton();
            this.buttonMatCopy = new Infragistics.Win.Misc.UltraButton();
            this.buttonMatNew = new Infragistics.Win.Misc.UltraButton();
            this.buttonMatChange = new Infragistics.Win.Misc.UltraButton();
            this.buttonMatRemove = new Infragistics.Win.Misc.UltraButton();
            this.groupCategory = new Infragistics.Win.Misc.UltraGroupBox();
            this.buttonCatNew = new Infragistics.Win.Misc.UltraButton();
            this.buttonRenameCat = new Infragistics.Win.Misc.UltraButton();
            this.buttonCatRemove = new Infragistics.Win.Misc.UltraButton();
            this.groupVisu = new Infragistics.Win.Misc.UltraGroupBox();
            this.statusText = new System.Windows.Forms.Label();
            this.buttonSetVisu = new Infragistics.Win.Misc.UltraButton();
            this.buttonCheckMats = new Infragistics.Win.Misc.UltraButton();
            this.buttonRemoveVisu = new Infragistics.Win.Misc.UltraButton();
            this.copyMaterialContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.menuItemRename = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemNewCategory = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemRemoveCategory = new System.Windows.Forms.ToolStripMenuItem();
            this.menuSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.menuItemChange = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemNewMaterial = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemRemove = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemPaste = new System.Windows.Forms.ToolStripMenuItem();
            this.menuSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.menuItemSetVisualisation = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemRemoveVisu = new System.Windows.Forms.ToolStripMenuItem();
            this.mainPanel = new Infragistics.Win.Misc.UltraPanel();
            this.titleLabel = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.database)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupMaterial)).BeginInit();
            this.groupMaterial.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupCategory)).BeginInit();
            this.groupCategory.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupVisu)).BeginInit();
            this.groupVisu.SuspendLayout();
            this.copyMaterialContextMenu.SuspendLayout();
            this.mainPanel.ClientArea.SuspendLayout();
            this.mainPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // database
            // 
            appearance1.BorderColor = System.Drawing.Color.LightGray;
            appearance1.BorderColor2 = System.Drawing.Color.Silver;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData|";
            this.database.Appearance = appearance1;
            resources.ApplyResources(this.database, "database");
            this.database.MinimumSize = new System.Drawing.Size(132, 300);
            this.database.Name = "database";
            this.database.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.OnAfterSelect);
            this.database.MouseDown += new System.Windows.Forms.MouseEventHandler(this.OnMouseDownDataBase);
            this.database.DoubleClick += new System.EventHandler(this.OnDataBase_Click);
            this.database.AfterActivate += new Infragistics.Win.UltraWinTree.AfterNodeChangedEventHandler(this.OnAfterActivate);
            // 
            // mAdmin
            // 
            this.mAdmin.AcceptsFocus = false;
            resources.ApplyResources(this.mAdmin, "mAdmin");
            this.mAdmin.Name = "mAdmin";
            this.mAdmin.Click += new System.EventHandler(this.OnAdmin);
            // 
            // groupMaterial
            // 
            this.groupMaterial.Controls.Add(this.buttonMatPaste);
            this.groupMaterial.Controls.Add(this.buttonMatCopy);
            this.groupMaterial.Controls.Add(this.buttonMatNew);
            this.groupMaterial.Controls.Add(this.buttonMatChange);
            this.groupMaterial.Controls.Add(this.buttonMatRemove);
            resources.ApplyResources(this.groupMaterial, "groupMaterial");
            this.groupMaterial.Name = "groupMaterial";
            // 
            // buttonMatPaste
            // 
            this.buttonMatPaste.AcceptsFocus = false;
            resources.ApplyResources(this.buttonMatPaste, "buttonMatPaste");
            this.buttonMatPaste.Name = "buttonMatPaste";
            this.buttonMatPaste.Click += new System.EventHandler(this.OnPasteMaterial);
            // 
            // buttonMatCopy
            // 
            this.buttonMatCopy.AcceptsFocus = false;
            resources.ApplyResources(this.buttonMatCopy, "buttonMatCopy");
            this.buttonMatCopy.Name = "buttonMatCopy";
            this.buttonMatCopy.Click += new System.EventHandler(this.OnCopyMaterial);
            // 
            // buttonMatNew
            // 
            this.buttonMatNew.AcceptsFocus = false;
            resources.ApplyResources(this.buttonMatNew, "buttonMatNew");
            this.buttonMatNew.Name = "buttonMatNew";
            this.buttonMatNew.Click += new System.EventHandler(this.OnNewCategory_Click);
            // 
            // buttonMatChange
            // 
            this.buttonMatChange.AcceptsFocus = false;
            resources.ApplyResources(this.buttonMatChange, "buttonMatChange");
            this.buttonMatChange.Name = "buttonMatChange";
            this.buttonMatChange.Click += new System.EventHandler(this.OnChangeMaterial);
            // 
            // buttonMatRemove
            // 
            this.buttonMatRemove.AcceptsFocus = false;
            resources.ApplyResources(this.buttonMatRemove, "buttonMatRemove");
            this.buttonMatRemove.Name = "buttonMatRemove";
            this.buttonMatRemove.Click += new System.EventHandler(this.OnRemoveMat);
            // 
            // groupCategory
            // 
            this.groupCategory.Controls.Add(this.buttonCatNew);
            this.groupCategory.Controls.Add(this.buttonRenameCat);
            this.groupCategory.Controls.Add(this.buttonCatRemove);
            resources.ApplyResources(this.groupCategory, "groupCategory");
            this.groupCategory.Name = "groupCategory";
            // 
            // buttonCatNew
            // 
            this.buttonCatNew.AcceptsFocus = false;
            resources.ApplyResources(this.buttonCatNew, "buttonCatNew");
            this.buttonCatNew.Name = "buttonCatNew";
            this.buttonCatNew.Click += new System.EventHandler(this.OnRenameCat);
            // 
            // buttonRenameCat
            // 
            this.buttonRenameCat.AcceptsFocus = false;
            resources.ApplyResources(this.buttonRenameCat, "buttonRenameCat");
            this.buttonRenameCat.Name = "buttonRenameCat";
            this.buttonRenameCat.Click += new System.EventHandler(this.OnRenameMat);
            // 
            // buttonCatRemove
            // 
            this.buttonCatRemove.AcceptsFocus = false;
            resources.ApplyResources(this.buttonCatRemove, "buttonCatRemove");
            this.buttonCatRemove.Name = "buttonCatRemove";
            this.buttonCatRemove.Click += new System.EventHandler(this.OnRemoveCategory);
            // 
            // groupVisu
            // 
            this.groupVisu.Controls.Add(this.statusText);
            this.groupVisu.Controls.Add(this.buttonSetVisu);
            this.groupVisu.Controls.Add(this.buttonCheckMats);
            this.groupVisu.Controls.Add(this.buttonRemoveVisu);
            resources.ApplyResources(this.groupVisu, "groupVisu");
            this.groupVisu.Name = "groupVisu";
            // 
            // statusText
            // 
            this.statusText.AutoEllipsis = true;
            resources.ApplyResources(this.statusText, "statusText");
            this.statusText.Name = "statusText";
            // 
            // buttonSetVisu
            // 
            resources.ApplyResources(this.buttonSetVisu, "buttonSetVisu");
            this.buttonSetVisu.Name = "buttonSetVisu";
            this.buttonSetVisu.Click += new System.EventHandler(this.OnVisuFile_Click);
            // 
            // buttonCheckMats
            // 
            this.buttonCheckMats.AcceptsFocus = false;
            resources.ApplyResources(this.buttonCheckMats, "buttonCheckMats");
            this.buttonCheckMats.Name = "buttonCheckMats";
            this.buttonCheckMats.Click += new System.EventHandler(this.OnCheck);
            // 
            // buttonRemoveVisu
            // 
            this.buttonRemoveVisu.AcceptsFocus = false;
            resources.ApplyResources(this.buttonRemoveVisu, "buttonRemoveVisu");
            this.buttonRemoveVisu.Name = "buttonRemoveVisu";
            this.buttonRemoveVisu.Click += new System.EventHandler(this.OnRemoveVisuFile_Click);
            // 
            // copyMaterialContextMenu
            // 
            this.copyMaterialContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemRename,
            this.menuItemNewCategory,
            this.menuItemRemoveCategory,
            this.menuSeparator1,
            this.menuItemChange,
            this.menuItemNewMaterial,
            this.menuItemRemove,
            this.menuItemCopy,
            this.menuItemPaste,
            this.menuSeparator2,
            this.menuItemSetVisualisation,
            this.menuItemRemoveVisu});
            this.copyMaterialContextMenu.Name = "copyMaterialContextMenu";
            resources.ApplyResources(this.copyMaterialContextMenu, "copyMaterialContextMenu");
            // 
            // menuItemRename
            // 
            this.menuItemRename.Name = "menuItemRename";
            resources.ApplyResources(this.menuItemRename, "menuItemRename");
            this.menuItemRename.Click += new System.EventHandler(this.OnRenameMat);
            // 
            // menuItemNewCategory
            // 
            this.menuItemNewCategory.Name = "menuItemNewCategory";
            resources.ApplyResources(this.menuItemNewCategory, "menuItemNewCategory");
            this.menuItemNewCategory.Click += new System.EventHandler(this.OnRenameCat);
            // 
            // menuItemRemoveCategory
            // 
            this.menuItemRemoveCategory.Name = "menuItemRemoveCategory";
            resources.ApplyResources(this.menuItemRemoveCategory, "menuItemRemoveCategory");
            this.menuItemRemoveCategory.Click += new System.EventHandler(this.OnRemoveCategory);
            // 
            // menuSeparator1
            // 
            this.menuSeparator1.Name = "menuSeparator1";
            resources.ApplyResources(this.menuSeparator1, "menuSeparator1");
            // 
            // menuItemChange
            // 
            this.menuItemChange.Name = "menuItemChange";
            resources.ApplyResources(this.menuItemChange, "menuItemChange");
            this.menuItemChange.Click += new System.EventHandler(this.OnChangeMaterial);
            // 
            // menuItemNewMaterial
            // 
            this.menuItemNewMaterial.Name = "menuItemNewMaterial";
            resources.ApplyResources(this.menuItemNewMaterial, "menuItemNewMaterial");
            this.menuItemNewMaterial.Click += new System.EventHandler(this.OnNewCategory_Click);
            // 
            // menuItemRemove
            // 
            this.menuItemRemove.Name = "menuItemRemove";
            resources.ApplyResources(this.menuItemRemove, "menuItemRemove");
            this.menuItemRemove.Click += new System.EventHandler(this.OnRemoveMat);
            // 
            // menuItemCopy
            // 
            this.menuItemCopy.Name = "menuItemCopy";
            resources.ApplyResources(this.menuItemCopy, "menuItemCopy");
            this.menuItemCopy.Click += new System.EventHandler(this.OnCopyMaterial);
            // 
            // menuItemPaste
            // 
            this.menuItemPaste.Name = "menuItemPaste";
            resources.ApplyResources(this.menuItemPaste, "menuItemPaste");
            this.menuItemPaste.Click += new System.EventHandler(this.OnPasteMaterial);
            // 
            // menuSeparator2
            // 
            this.menuSeparator2.Name = "menuSeparator2";
            resources.ApplyResources(this.menuSeparator2, "menuSeparator2");
            // 
            // menuItemSetVisualisation
            // 
            this.menuItemSetVisualisation.Name = "menuItemSetVisualisation";
            resources.ApplyResources(this.menuItemSetVisualisation, "menuItemSetVisualisation");
            this.menuItemSetVisualisation.Click += new System.EventHandler(this.OnVisuFile_Click);
            // 
            // menuItemRemoveVisu
            // 
            this.menuItemRemoveVisu.Name = "menuItemRemoveVisu";
            resources.ApplyResources(this.menuItemRemoveVisu, "menuItemRemoveVisu");
            this.menuItemRemoveVisu.Click += new System.EventHandler(this.OnRemoveVisuFile_Click);
            // 
            // mainPanel
            // 
            appearance2.BackColor = System.Drawing.SystemColors.Control;
            appearance2.BackColor2 = System.Drawing.SystemColors.Control;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|";
            this.mainPanel.Appearance = appearance2;
            // 
            // mainPanel.ClientArea
            // 
            this.mainPanel.ClientArea.Controls.Add(this.titleLabel);
            this.mainPanel.ClientArea.Controls.Add(this.database);
            this.mainPanel.ClientArea.Controls.Add(this.groupVisu);
            this.mainPanel.ClientArea.Controls.Add(this.groupMaterial);
            this.mainPanel.ClientArea.Controls.Add(this.groupCategory);
            this.mainPanel.ClientArea.Controls.Add(this.mAdmin);
            resources.ApplyResources(this.mainPanel, "mainPanel");
            this.mainPanel.Name = "mainPanel";
            // 
            // titleLabel
            // 
            resources.ApplyResources(appearance3, "appearance3");
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            appearance3.ForceApplyResources = "FontData|";
            this.titleLabel.Appearance = appearance3;
            resources.ApplyResources(this.titleLabel, "titleLabel");
            this.titleLabel.Name = "titleLabel";
            // 
            // AECMaterialDataBaseControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.mainPanel);
            this.Name = "AECMaterialDataBaseControl";
            ((System.ComponentModel.ISupportInitialize)(this.database)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupMaterial)).EndInit();
            this.groupMaterial.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupCategory)).EndInit();
            this.groupCategory.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupVisu)).EndInit();
            this.groupVisu.ResumeLayout(false);
            this.copyMaterialContextMenu.ResumeLayout(false);
            this.mainPanel.ClientArea.ResumeLayout(false);
            this.mainPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
      
    }
}
