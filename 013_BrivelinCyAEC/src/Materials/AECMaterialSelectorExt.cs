/*
 * Lets the user choose the material held at one position of an AECMaterialList: from a popup tree
 * of the whole material database, from a popup list of recently used materials, or by editing or
 * computing the material in dialogs. InitializeSelection binds the list and index, and Material
 * reads that slot back. A pick from the tree or the used list disposes the old entry and writes a
 * clone of the database material into the same slot, keeping its VisuMaterialIndex, then raises
 * MaterialChanged. Raising the event also records the name in the shared used-material settings
 * and rebuilds the list box. Nearly every handler ends in an empty catch, so errors pass without
 * notice.
 */
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Resources;
using Brivelin.CyCore.Settings;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Infragistics.Win;
using Infragistics.Win.Misc;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace Brivelin.CyAEC.Materials
{
    /// <summary>
    /// Material selector as extended control
    /// </summary>
    [DefaultEvent("MaterialChanged")]
    [ToolboxItem(true)]
    public class AECMaterialSelectorExt : UserControl, ISupportInitialize
    {
        /// <summary>
        /// Position in m_MaterialList that this control reads and overwrites; set only by
        /// InitializeSelection after its bounds checks.
        /// </summary>
        private int m_MaterialIndex;
        /// <summary>
        /// The caller's list, not a copy: picks replace the entry at m_MaterialIndex in place, so
        /// the caller sees the new object in its own list.
        /// </summary>
        private AECMaterialList m_MaterialList = (AECMaterialList)null;
        private TreeView m_TreeView = (TreeView)null;
        /// <summary>
        /// Tree node whose material was last applied. It is cleared whenever the slot changes by
        /// another route, so the next tree pick is not mistaken for a repeat and the Opened handler
        /// falls back to a search by name.
        /// </summary>
        private TreeNode m_SelectedNode = (TreeNode)null;
        private ListBox m_UsedMaterialListBox = (ListBox)null;
        /// <summary>
        /// Backing delegates for MaterialChanged and OnGetPoly, swapped atomically by the custom
        /// add and remove accessors.
        /// </summary>
        private EventHandler m_OnMaterialChanged;
        private EventHandler<AECMaterialSelectorExt.ObjectEventArgs> m_OnGetPoly;
        private IContainer components;
        private UltraButton m_ArrowButton;
        private UltraDropDownButton m_UsedMaterialButton;
        private UltraDropDownButton m_MaterialTreeButton;
        private UltraPopupControlContainer m_MaterialPopupControlContainer;
        private UltraLabel m_CategoryLabel;
        private UltraLabel m_EntryLabel;
        private UltraPopupControlContainer m_UserMaterialPopupControlContainer;
        private UltraButton m_MaterialInfoButton;
        private System.Windows.Forms.ToolTip m_ToolTip;
        private UltraButton m_MaterialHollowSpaceInfoButton;

        /// <summary>
        /// Constructor
        /// </summary>
        public AECMaterialSelectorExt()
        {
            // Must run first, because the popup containers and drop-down buttons wired below are
            // created there.
            this.InitializeComponent();
            try
            {
                // The tree and the list box are never added to Controls; each lives only inside a
                // popup container opened by its drop-down button, which is why Dispose frees them
                // explicitly.
                this.m_TreeView = new TreeView();
                this.m_TreeView.Width = 350;
                this.m_TreeView.DoubleClick += new EventHandler(this.m_TreeView_DoubleClick);
                this.m_TreeView.KeyDown += new KeyEventHandler(this.m_TreeView_KeyDown);
                this.m_TreeView.MouseDown += new MouseEventHandler(this.m_TreeView_MouseDown);
                // Chain for the tree: m_MaterialTreeButton opens m_MaterialPopupControlContainer,
                // which shows m_TreeView. The used list below is wired the same way.
                this.m_MaterialPopupControlContainer.PopupControl = (Control)this.m_TreeView;
                this.m_MaterialTreeButton.PopupItem = (IPopupItem)this.m_MaterialPopupControlContainer;
                this.m_UsedMaterialListBox = new ListBox();
                this.m_UsedMaterialListBox.Width = 350;
                this.m_UsedMaterialListBox.Height = 200;
                this.m_UsedMaterialListBox.DoubleClick += new EventHandler(this.m_UsedMaterialListBox_DoubleClick);
                this.m_UsedMaterialListBox.KeyDown += new KeyEventHandler(this.UsedMaterialListBox_KeyDown);
                this.m_UsedMaterialListBox.MouseDown += new MouseEventHandler(this.UsedMaterialListBox_MouseDown);
                this.m_UserMaterialPopupControlContainer.PopupControl = (Control)this.m_UsedMaterialListBox;
                this.m_UsedMaterialButton.PopupItem = (IPopupItem)this.m_UserMaterialPopupControlContainer;
            }
            catch
            {
            }
        }

        /// <summary>Current material</summary>
        [Browsable(false)]
        public AECMaterial Material
        {
            // Any exception, for example a null list before InitializeSelection or an index past
            // the end, yields a fresh default AECMaterial on each call, so changes made to that
            // object are not kept. An entry that is not an AECMaterial yields null through the
            // as-cast.
            get
            {
                try
                {
                    return this.m_MaterialList[this.m_MaterialIndex] as AECMaterial;
                }
                catch
                {
                    return new AECMaterial();
                }
            }
        }

        /// <summary>
        /// Initializes selection of current material
        /// </summary>
        /// <param name="materialList">Material list containing the given material</param>
        /// <param name="material">Material to be selected in TreeView</param>
        public void InitializeSelection(AECMaterialList materialList,
            IAECMaterial material)
        {
            // Resolves the material to its index and reuses the index overload. A material not in
            // the list throws, the catch swallows it, and the earlier selection stays.
            try
            {
                int index = materialList.IndexOf(material);
                if (index < 0)
                {
                    throw new BaseInvalidOperationException(Resources.Strings.strMaterialInvalid);
                }
                this.InitializeSelection(materialList, index);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Initializes selection of current material
        /// </summary>
        /// <param name="materialList">Material list containing the given material</param>
        /// <param name="materialIndex">Index of material to be selected in TreeView</param>
        public void InitializeSelection(
            AECMaterialList materialList,
            int materialIndex)
        {
            // Each check throws into the empty catch, so invalid input leaves list, index and
            // label as they were. Example: a list of 3 entries with index 3 fails the Count check.
            try
            {
                if (materialList == null)
                    throw new BaseInvalidOperationException(Resources.Strings.strMaterialInvalid);
                if (materialIndex < 0)
                    throw new BaseInvalidOperationException(Resources.Strings.strMaterialInvalid);
                if (materialIndex >= materialList.Count)
                    throw new BaseInvalidOperationException(Resources.Strings.strMaterialInvalid);
                if (materialList[materialIndex] == null)
                    throw new BaseInvalidOperationException(Resources.Strings.strMaterialInvalid);
                this.m_MaterialList = materialList;
                this.m_MaterialIndex = materialIndex;
                // Forget the remembered tree node so the next popup opening looks the material up
                // by name.
                this.m_SelectedNode = (TreeNode)null;
                this.m_EntryLabel.Text = this.Material.Name;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Occurs when the user selected another material and the property 'Material' has changed.
        /// </summary>
        [Description("Occurs when the user selected another material and the property 'Material' has changed.")]
        public event EventHandler MaterialChanged
        {
            // Lock-free add: combines with the current delegate and retries the compare-exchange
            // until no other thread has replaced the field between the read and the swap.
            add
            {
                EventHandler eventHandler = this.m_OnMaterialChanged;
                EventHandler comparand;
                do
                {
                    comparand = eventHandler;
                    EventHandler eventHandler1 = (EventHandler)Delegate.Combine((Delegate)comparand, (Delegate)value);
                    eventHandler = Interlocked.CompareExchange<EventHandler>(ref this.m_OnMaterialChanged, eventHandler1, comparand);
                }
                while (eventHandler != comparand);
            }
            // Same retry loop as add, using Delegate.Remove; removing a handler that was never
            // added leaves the delegate unchanged.
            remove
            {
                EventHandler eventHandler = this.m_OnMaterialChanged;
                EventHandler comparand;
                do
                {
                    comparand = eventHandler;
                    EventHandler eventHandler1 = (EventHandler)Delegate.Remove((Delegate)comparand, (Delegate)value);
                    eventHandler = Interlocked.CompareExchange<EventHandler>(ref this.m_OnMaterialChanged, eventHandler1, comparand);
                }
                while (eventHandler != comparand);
            }
        }

        /// <summary>
        /// Occurs when the polygon for creating a material from data is requested
        /// </summary>
        public event EventHandler<AECMaterialSelectorExt.ObjectEventArgs> OnGetPoly
        {
            // Same compare-exchange pattern as MaterialChanged, for the polygon request.
            add
            {
                EventHandler<AECMaterialSelectorExt.ObjectEventArgs> eventHandler = this.m_OnGetPoly;
                EventHandler<AECMaterialSelectorExt.ObjectEventArgs> comparand;
                do
                {
                    comparand = eventHandler;
                    EventHandler<AECMaterialSelectorExt.ObjectEventArgs> eventHandler1 = (EventHandler<AECMaterialSelectorExt.ObjectEventArgs>)Delegate.Combine((Delegate)comparand, (Delegate)value);
                    eventHandler = Interlocked.CompareExchange<EventHandler<AECMaterialSelectorExt.ObjectEventArgs>>(ref this.m_OnGetPoly, eventHandler1, comparand);
                }
                while (eventHandler != comparand);
            }
            remove
            {
                EventHandler<AECMaterialSelectorExt.ObjectEventArgs> eventHandler = this.m_OnGetPoly;
                EventHandler<AECMaterialSelectorExt.ObjectEventArgs> comparand;
                do
                {
                    comparand = eventHandler;
                    EventHandler<AECMaterialSelectorExt.ObjectEventArgs> eventHandler1 = (EventHandler<AECMaterialSelectorExt.ObjectEventArgs>)Delegate.Remove((Delegate)comparand, (Delegate)value);
                    eventHandler = Interlocked.CompareExchange<EventHandler<AECMaterialSelectorExt.ObjectEventArgs>>(ref this.m_OnGetPoly, eventHandler1, comparand);
                }
                while (eventHandler != comparand);
            }
        }

        /// <summary>Fires MaterialChanged event</summary>
        protected virtual void FireMaterialChanged(EventArgs e)
        {
            // The name is recorded and the used list rebuilt only when at least one
            // MaterialChanged handler is attached; without subscribers the recent list is not
            // updated.
            if (this.m_OnMaterialChanged != null)
            {
                this.m_OnMaterialChanged((object)this, e);
                if (this.Material != null)
                {
                    // Appends the current name to the used-material settings shared by the
                    // application, so the following rebuild lists it.
                    Brivelin.CyCore.Application.Settings.Common.AddMaterialName(this.Material.Name);
                    this.RefreshMaterialListBox();
                }
            }
        }

        /// <summary>
        /// Shows MaterialCreateDialog to create a new user defined material
        /// </summary>
        private void cmdUserDefinedMaterial_Click(object sender, EventArgs e)
        {
            // Wired to m_ArrowButton. Loads the visual material first when missing, then edits the
            // current slot in place; only an OK result updates the label and raises the change.
            try
            {
                if (this.Material.VisuMaterial == null)
                    this.Material.LoadVisuMaterial();
                if (this.Material.ShowDialog(Brivelin.CyCore.Application.MDIWindow) != DialogResult.OK)
                    return;
                this.m_EntryLabel.Text = this.Material.Name;
                this.FireMaterialChanged((EventArgs)null);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Shows EditMaterialDatabaseDialog to edit the material database
        /// </summary>
        private void cmdEditMaterialDatabase_Click(object sender, EventArgs e)
        {
            // The using block disposes the dialog even on the early return for a non-OK result.
            // Only after OK are the tree and list rebuilt, so they reflect the edited database.
            using (EditMaterialDatabaseDialog dialog = new EditMaterialDatabaseDialog())
            {
                if (dialog.ShowDialog(Brivelin.CyCore.Application.MDIWindow) != DialogResult.OK)
                    return;
            }
            this.RefreshMaterialTree();
            this.RefreshMaterialListBox();
        }

        /// <summary>
        /// Creates a Material from wall coordinates and shows a dialog
        /// </summary>
        private void cmdCreateMaterialByData_Click(object sender, EventArgs e)
        {
            // Wired to the hollow-space button. Nothing happens unless an OnGetPoly handler is
            // attached.
            try
            {
                if (this.Material.VisuMaterial == null)
                    this.Material.LoadVisuMaterial();
                if (this.m_OnGetPoly != null)
                {

                    // Handlers receive an empty Poly2 and may fill or replace it. The form gets
                    // args.Arguments after all handlers have run, cast to Poly2, which is null if
                    // a handler stored another type.
                    AECMaterialSelectorExt.ObjectEventArgs args = new AECMaterialSelectorExt.ObjectEventArgs((object)new Poly2());
                    this.m_OnGetPoly((object)this, args);
                    Lambda_eq_10077_Form lambdaEq10077Form = new Lambda_eq_10077_Form(args.Arguments as Poly2);
                    // The form's dT and Tm inputs are preset to these values before it is shown.
                    lambdaEq10077Form.Data.dT = 10.0;
                    lambdaEq10077Form.Data.Tm = 283.0;
                    if (lambdaEq10077Form.ShowDialog(Brivelin.CyCore.Application.MDIWindow) != DialogResult.OK)
                        return;
                    // b and d are rounded to whole numbers for the name, and d comes first in the
                    // format. Example: d = 40.4 and b = 12.6 give 40 and 13; Math.Round rounds
                    // halves to even, so 2.5 gives 2.
                    int num1 = (int)Math.Round(lambdaEq10077Form.Data.b, 0);
                    int num2 = (int)Math.Round(lambdaEq10077Form.Data.d, 0);
                    this.Material.Name = string.Format(Strings.strHollowSpace10077, (object)num2, (object)num1);
                    // The current slot is overwritten in place with the computed conductivity and
                    // the hollow-space token; the list entry is not replaced.
                    this.Material.SetThermalConductivity(lambdaEq10077Form.Data.leq);
                    this.Material.SetToken(Strings.strHollowSpace);
                    this.m_EntryLabel.Text = this.Material.Name;
                    this.FireMaterialChanged((EventArgs)null);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Computes the height of the tree box from the number of entries below the root
        /// </summary>
        private void m_MaterialPopupControlContainer_Opening(object sender, CancelEventArgs e)
        {
            // Sizes the tree to show the root plus its direct children: ItemHeight × (children +
            // 1) + 4. Example: ItemHeight 16 with 5 children gives 16 × 6 + 4 = 100 pixels. Deeper
            // levels are not counted, and an empty tree keeps its height.
            try
            {
                if (this.m_TreeView.Nodes.Count < 1)
                    return;

                TreeNode root = this.m_TreeView.Nodes[0];
                if (root != null)
                {
                    this.m_TreeView.Height = this.m_TreeView.ItemHeight * (root.Nodes.Count + 1) + 4;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// When the popup was opened then the selected node of the the tree will be shown
        /// </summary>
        private void m_MaterialPopupControlContainer_Opened(object sender, EventArgs e)
        {
            try
            { 
                // On an empty tree Nodes[0] throws, and the catch skips all later steps.
                TreeNode root = this.m_TreeView.Nodes[0];
                if (!root.IsExpanded)
                {
                    root.Expand();
                }
                // Prefers the node last applied. Otherwise it searches all levels for a node whose
                // Name key equals the material name and takes the first hit. GetNode sets that key
                // to the unstripped database name.
                if (this.m_SelectedNode != null)
                {
                    this.m_TreeView.SelectedNode = this.m_SelectedNode;
                }
                else
                {
                    TreeNode[] tmp = this.m_TreeView.Nodes.Find(this.Material.Name, true);
                    if (tmp != null && tmp.Length > 0)
                    {
                        this.m_TreeView.SelectedNode = tmp[0];
                    }
                }
                // Gives the tree keyboard focus so Escape reaches m_TreeView_KeyDown.
                if (!this.m_TreeView.Focused)
                {
                    bool notUsed = this.m_TreeView.Focus();
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Shows MaterialCreateDialog to create a new user defined material
        /// </summary>
        private void cmdOpenMaterial_Click(object sender, EventArgs e)
        {
            // Same steps as cmdUserDefinedMaterial_Click: edits the current slot in place and
            // raises the change only on OK.
            try
            {
                if (this.Material.VisuMaterial == null)
                    this.Material.LoadVisuMaterial();
                if (this.Material.ShowDialog(Brivelin.CyCore.Application.MDIWindow) != DialogResult.OK)
                    return;
                this.m_EntryLabel.Text = this.Material.Name;
                this.FireMaterialChanged((EventArgs)null);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Occurs when the user double-clicks in the material tree
        /// Closes the popup control
        /// </summary>
        private void m_TreeView_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                // Only closes the popup; the first click of the double-click already applied the
                // material in m_TreeView_MouseDown.
                this.m_MaterialPopupControlContainer.Close();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Closes the popUp control, if the escape key was pressed
        /// </summary>
        private void m_TreeView_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // Escape closes the popup without applying anything; other keys are ignored here.
                if (e.KeyCode != Keys.Escape)
                    return;
                this.m_MaterialPopupControlContainer.Close();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Handles MouseDown events
        /// Applies the material, if the user clicked at a node
        /// </summary>
        private void m_TreeView_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                // Clicks on empty tree space find no node and are ignored. Clicks on category
                // nodes select them but apply nothing, because their Tag is not an AECMaterial.
                TreeNode node = this.m_TreeView.GetNodeAt(e.Location);
                if (node == null)
                    return;
                // The clicked node is selected and its material applied, also when the tree had no
                // selection before.
                this.m_TreeView.SelectedNode = node;
                this.ApplyMaterialFromTreeView();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Closes the popup control, if the escape key was pressed
        /// </summary>
        private void UsedMaterialListBox_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // Escape closes the used-material popup; other keys are ignored.
                if (e.KeyCode != Keys.Escape)
                    return;
                this.m_UserMaterialPopupControlContainer.Close();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Handles MouseDown events
        /// Selects the used material, if the user clicked on an other item
        /// or sorts the used materials or clears the list
        /// </summary>
        private void UsedMaterialListBox_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                // Items are either MaterialStringEntry objects for materials or plain strings for
                // the separator and the command entries, so the two cases are told apart by type.
                if (!(sender is ListBox listBox))
                    return;
                if (listBox.SelectedItem is AECMaterialSelectorExt.MaterialStringEntry)
                {
                    AECMaterialSelectorExt.MaterialStringEntry materialStringEntry = listBox.SelectedItem as AECMaterialSelectorExt.MaterialStringEntry;
                    if (materialStringEntry.Material != null)
                    {
                        // The old entry's VisuMaterialIndex is read before it is disposed, so the
                        // clone takes over the same visual slot.
                        int visuMaterialIndex = this.m_MaterialList[this.m_MaterialIndex].VisuMaterialIndex;
                        this.m_MaterialList[this.m_MaterialIndex].Dispose();
                        // The slot receives a clone, never the database instance found by
                        // FindMaterial.
                        AECMaterial material = (AECMaterial)materialStringEntry.Material.Clone();
                        material.LoadVisuMaterial();
                        material.SetVisuMaterialIndex(visuMaterialIndex);
                        this.m_MaterialList[this.m_MaterialIndex] = material;
                        // Clearing the remembered node keeps a later tree pick of the previous
                        // material from being skipped as a repeat.
                        this.m_SelectedNode = (TreeNode)null;
                        this.m_EntryLabel.Text = material.Name;
                        this.m_UserMaterialPopupControlContainer.Close();
                        this.FireMaterialChanged((EventArgs)null);
                        return;
                    }
                }
                // Command entries are matched against the localized texts, ignoring case. The
                // separator matches neither text and does nothing.
                string strB = listBox.SelectedItem as string;
                if (strB == null)
                    return;
                // This entry closes the popup, sorts the stored used materials and rebuilds the
                // list.
                if (string.Compare(ResourceHelper.GetString(Strings.strShowMaterialManager), strB, true) == 0)
                {
                    this.m_UserMaterialPopupControlContainer.Close();
                    CommonSettings.SortMaterials(Brivelin.CyCore.Application.Settings.Common.UsedMaterials);
                    this.RefreshMaterialListBox();
                }
                else
                {
                    // Any string other than the clear entry ends here. Clearing needs a Yes
                    // answer, and the dialog caption comes from Parent.Text.
                    if (string.Compare(ResourceHelper.GetString(Strings.strClearMaterialList), strB, true) != 0)
                        return;
                    string text = ResourceHelper.GetString(Strings.strClearMaterialListQuestion);
                    this.m_UserMaterialPopupControlContainer.Close();
                    if (MessageBox.Show(text, this.Parent.Text, MessageBoxButtons.YesNo) != DialogResult.Yes)
                        return;
                    // Empties the shared settings list; the rebuild then disables the
                    // used-material button.
                    Brivelin.CyCore.Application.Settings.Common.UsedMaterials.Clear();
                    this.RefreshMaterialListBox();
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Occurs when the user double-clicks on a item in the used materials list box
        /// Closes the popup control
        /// </summary>
        private void m_UsedMaterialListBox_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                // Only closes the popup; selection is handled in UsedMaterialListBox_MouseDown.
                this.m_UserMaterialPopupControlContainer.Close();
            }
            catch
            {
            }
        }

        /// <summary>
        /// BeginInit and EndInit are empty, so designer initialization brackets have no effect.
        /// </summary>
        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        /// <summary>
        /// Finds material by name in db
        /// </summary>
        private AECMaterial FindMaterial(string name, AECMaterialCategory cat)
        {
            // Depth-first search: the materials of this category are checked before any child
            // category, and the first match wins. A match is either the raw name ignoring case or
            // the name after AddPrefix compared with case.
            IAECMaterialEnumerator enumerator1 = cat.Materials.GetEnumerator();
            try
            {
                while (enumerator1.MoveNext())
                {
                    AECMaterial current = (AECMaterial)enumerator1.Current;
                    string str = AECMaterialDatabase.AddPrefix(name, true);
                    if (string.Compare(current.Name, name, true) == 0 || string.Compare(current.Name, str) == 0)
                        return current;
                }
            }
            finally
            {
                (enumerator1 as IDisposable)?.Dispose();
            }
            // Recurses into child categories in order; null means no category below cat holds the
            // name.
            IAECMaterialCategoryEnumerator enumerator2 = cat.Children.GetEnumerator();
            try
            {
                while (enumerator2.MoveNext())
                {
                    AECMaterialCategory current = enumerator2.Current;
                    AECMaterial material = this.FindMaterial(name, current);
                    if (material != null)
                        return material;
                }
                return (AECMaterial)null;
            }
            finally
            {
                (enumerator2 as IDisposable)?.Dispose();
            }
        }

        /// <summary>
        /// Finds material by name in db
        /// </summary>
        private AECMaterial FindMaterial(string name)
        {
            // Searches from the root category of the application's material database.
            return FindMaterial(name, AECManager.MaterialDatabase.Root);
        }

        /// <summary>
        /// Fills the content and size of the used material list
        /// </summary>
        private void RefreshMaterialListBox()
        {
            try
            {
                if (this.m_UsedMaterialListBox == null)
                {
                    return;
                }

                // The settings list is copied, so the removals after the loop do not change the
                // collection being enumerated.
                this.m_UsedMaterialListBox.Items.Clear();
                List<UsedMaterialItem> usedMaterialItemList1 = new List<UsedMaterialItem>();
                List<UsedMaterialItem> usedMaterialItemList2 = new List<UsedMaterialItem>();
                usedMaterialItemList2.AddRange((IEnumerable<UsedMaterialItem>)Brivelin.CyCore.Application.Settings.Common.UsedMaterials);
                this.m_UsedMaterialButton.Enabled = true;
                // Numbering counts only names found in the database. Example: used names A, X
                // (missing), B produce "1 - A" and "2 - B", and X is queued for removal.
                int num = 1;
                foreach (UsedMaterialItem usedMaterialItem in usedMaterialItemList2)
                {
                    AECMaterial aecMaterial = this.FindMaterial(usedMaterialItem.MatName);
                    if (aecMaterial != null)
                    {
                        string str = (num.ToString() + " - " + AECMaterialDatabase.StripPrefix(aecMaterial.Name));
                        ListBox.ObjectCollection items = this.m_UsedMaterialListBox.Items;

                        int num1 = items.Add((object)new AECMaterialSelectorExt.MaterialStringEntry(aecMaterial, str));

                        ++num;
                    }
                    else
                        usedMaterialItemList1.Add(usedMaterialItem);
                }
                // The count includes names that were not found. Example: A plus missing X still
                // adds the separator, clear and sort entries under the single material.
                if (usedMaterialItemList2.Count > 1)
                {
                    string s1 = Strings.strUsedMaterialSeparator;
                    int num1 = this.m_UsedMaterialListBox.Items.Add((object)s1);
                    string s2 = ResourceHelper.GetString(Strings.strClearMaterialList);
                    int num2 = this.m_UsedMaterialListBox.Items.Add((object)s2);
                    string s3 = ResourceHelper.GetString(Strings.strShowMaterialManager);
                    int num3 = this.m_UsedMaterialListBox.Items.Add((object)s3);
                }
                // Height is the sum of all item heights plus one ItemHeight. Example: 5 items of
                // 15 pixels give 75 + 15 = 90.
                int num4 = 0;
                for (int index = 0; index < this.m_UsedMaterialListBox.Items.Count; ++index)
                    num4 += this.m_UsedMaterialListBox.GetItemHeight(index);
                this.m_UsedMaterialListBox.Height = num4 + this.m_UsedMaterialListBox.ItemHeight;

                // Names not found in the database are dropped from the stored settings.
                foreach (UsedMaterialItem usedMaterialItem in usedMaterialItemList1)
                    Brivelin.CyCore.Application.Settings.Common.UsedMaterials.Remove(usedMaterialItem);

                // If no used names remain, the list is emptied, the button disabled and the height
                // set to 0, even when every stored name was missing.
                if (Brivelin.CyCore.Application.Settings.Common.UsedMaterials.Count >= 1)
                    return;
                this.m_UsedMaterialListBox.Items.Clear();
                this.m_UsedMaterialButton.Enabled = false;
                this.m_UsedMaterialListBox.Height = 0;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Fills the content of the material tree
        /// </summary>
        private void RefreshMaterialTree()
        {
            // Rebuilds the tree from the database root and leaves only the root expanded. Runs on
            // Load and after the database dialog returns OK.
            try
            {
                if (this.m_TreeView == null)
                    return;
                this.m_TreeView.Nodes.Clear();
                TreeNode treeNode = this.GetNode(AECManager.MaterialDatabase.Root.Name, (object)AECManager.MaterialDatabase.Root);
                this.m_TreeView.Nodes.Add(treeNode);
                this.FillNode(treeNode, AECManager.MaterialDatabase.Root);
                treeNode.Expand();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Fills subnode recursively
        /// </summary>
        private void FillNode(TreeNode node, AECMaterialCategory cat)
        {
            // Under each node the child categories, each filled recursively, come before that
            // category's materials, which become leaves. An exception stops filling the rest of
            // that level without notice.
            try
            {
                IAECMaterialCategoryEnumerator enumerator1 = cat.Children.GetEnumerator();
                try
                {
                    while (enumerator1.MoveNext())
                    {
                        AECMaterialCategory current = enumerator1.Current;
                        TreeNode tmp = this.GetNode(current.Name, (object)current);
                        node.Nodes.Add(tmp);
                        this.FillNode(tmp, current);
                    }
                }
                finally
                {
                    (enumerator1 as IDisposable)?.Dispose();
                }
                IAECMaterialEnumerator enumerator2 = cat.Materials.GetEnumerator();
                try
                {
                    while (enumerator2.MoveNext())
                    {
                        AECMaterial current = (AECMaterial)enumerator2.Current;
                        TreeNode tmp = this.GetNode(current.Name, (object)current);
                        node.Nodes.Add(tmp);
                    }
                }
                finally
                {
                    (enumerator2 as IDisposable)?.Dispose();
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Concluded actions needed to apply the currently selected material
        /// (when material is selected in TreeView or the user double-clicks the material button)
        /// </summary>
        private void ApplyMaterialFromTreeView()
        {
            try
            {
                if (this.m_TreeView.SelectedNode == null)
                    return;

                // Re-clicking the node already applied does nothing, so the same material is not
                // disposed, cloned again or announced twice.
                if (this.m_TreeView.SelectedNode == this.m_SelectedNode)
                    return;

                // Category nodes carry an AECMaterialCategory Tag, so the cast gives null and the
                // popup stays open.
                AECMaterial tag = this.m_TreeView.SelectedNode.Tag as AECMaterial;
                
                if (tag != null)
                {
                    // Same replacement steps as the used-list path, except that the clone's name
                    // has its database prefix stripped.
                    int visuMaterialIndex = this.m_MaterialList[this.m_MaterialIndex].VisuMaterialIndex;
                    this.m_MaterialList[this.m_MaterialIndex].Dispose();
                    AECMaterial material = (AECMaterial)tag.Clone();
                    material.Name = AECMaterialDatabase.StripPrefix(material.Name);
                    material.LoadVisuMaterial();
                    material.SetVisuMaterialIndex(visuMaterialIndex);
                    this.m_MaterialList[this.m_MaterialIndex] = material;
                    this.m_EntryLabel.Text = material.Name;
                    // Remembered for the repeat check above and for selecting this node when the
                    // popup opens again.
                    this.m_SelectedNode = this.m_TreeView.SelectedNode;

                    this.m_MaterialPopupControlContainer.Close();
                    this.FireMaterialChanged((EventArgs)null);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Initializes a new tree node
        /// </summary>
        /// <param name="name">Material name</param>
        /// <param name="tag">Objekt that the node represents</param>
        private TreeNode GetNode(string name, object tag)
        {
            // The displayed text has the prefix stripped, while Name keeps the full database name
            // as the lookup key and Tag holds the category or material.
            try
            {
                return new TreeNode(AECMaterialDatabase.StripPrefix(name))
                {
                    Name = name,
                    Tag = tag
                };
            }
            catch
            {
                return (TreeNode)null;
            }
        }

        /// <summary>Loads the data of this control</summary>
        private void AECMaterialSelectorExt_Load(object sender, EventArgs e)
        {
            // Fills the tree and used list once when the control loads; after that they are
            // rebuilt only by the database dialog and by MaterialChanged.
            try
            {
                this.RefreshMaterialTree();
                this.RefreshMaterialListBox();
            }
            catch
            {
            }
        }

        /// <summary>Dummy event handler for leave event</summary>
        private void AECMaterialSelectorExt_Leave(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The popup tree and the list box are freed here because they are outside Controls; the
        /// popup containers and tooltip belong to components.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                    this.components.Dispose();
                if (this.m_TreeView != null)
                    this.m_TreeView.Dispose();
                if (this.m_UsedMaterialListBox != null)
                    this.m_UsedMaterialListBox.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Initializes the component
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(AECMaterialSelectorExt));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this.m_ArrowButton = new UltraButton();
            this.m_UsedMaterialButton = new UltraDropDownButton();
            this.m_MaterialTreeButton = new UltraDropDownButton();
            this.m_MaterialPopupControlContainer = new UltraPopupControlContainer(this.components);
            this.m_CategoryLabel = new UltraLabel();
            this.m_EntryLabel = new UltraLabel();
            this.m_UserMaterialPopupControlContainer = new UltraPopupControlContainer(this.components);
            this.m_MaterialInfoButton = new UltraButton();
            this.m_ToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.m_MaterialHollowSpaceInfoButton = new UltraButton();
            this.SuspendLayout();
            componentResourceManager.ApplyResources((object)this.m_ArrowButton, "m_ArrowButton");
            this.m_ArrowButton.Name = "m_ArrowButton";
            this.m_ArrowButton.Click += new EventHandler(this.cmdUserDefinedMaterial_Click);
            componentResourceManager.ApplyResources((object)this.m_UsedMaterialButton, "m_UsedMaterialButton");
            this.m_UsedMaterialButton.Name = "m_UsedMaterialButton";
            this.m_UsedMaterialButton.Style = SplitButtonDisplayStyle.DropDownButtonOnly;
            componentResourceManager.ApplyResources((object)this.m_MaterialTreeButton, "m_MaterialTreeButton");
            this.m_MaterialTreeButton.Name = "m_MaterialTreeButton";
            this.m_MaterialTreeButton.Style = SplitButtonDisplayStyle.DropDownButtonOnly;
            this.m_MaterialPopupControlContainer.Opening += new CancelEventHandler(this.m_MaterialPopupControlContainer_Opening);
            this.m_MaterialPopupControlContainer.Opened += new EventHandler(this.m_MaterialPopupControlContainer_Opened);
            componentResourceManager.ApplyResources((object)appearance1, "appearance1");
            this.m_CategoryLabel.Appearance = appearance1;
            componentResourceManager.ApplyResources((object)this.m_CategoryLabel, "m_CategoryLabel");
            this.m_CategoryLabel.Name = "m_CategoryLabel";
            componentResourceManager.ApplyResources((object)this.m_EntryLabel, "m_EntryLabel");
            componentResourceManager.ApplyResources((object)appearance2, "appearance2");
            this.m_EntryLabel.Appearance = appearance2;
            this.m_EntryLabel.Name = "m_EntryLabel";
            componentResourceManager.ApplyResources((object)this.m_MaterialInfoButton, "m_MaterialInfoButton");
            this.m_MaterialInfoButton.Name = "m_MaterialInfoButton";
            this.m_ToolTip.SetToolTip((Control)this.m_MaterialInfoButton, componentResourceManager.GetString("m_MaterialInfoButton.ToolTip"));
            this.m_MaterialInfoButton.Click += new EventHandler(this.cmdEditMaterialDatabase_Click);
            componentResourceManager.ApplyResources((object)this.m_MaterialHollowSpaceInfoButton, "m_MaterialHollowSpaceInfoButton");
            this.m_MaterialHollowSpaceInfoButton.Name = "m_MaterialHollowSpaceInfoButton";
            this.m_ToolTip.SetToolTip((Control)this.m_MaterialHollowSpaceInfoButton, componentResourceManager.GetString("m_MaterialHollowSpaceInfoButton.ToolTip"));
            this.m_MaterialHollowSpaceInfoButton.Click += new EventHandler(this.cmdCreateMaterialByData_Click);
            componentResourceManager.ApplyResources((object)this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add((Control)this.m_MaterialHollowSpaceInfoButton);
            this.Controls.Add((Control)this.m_MaterialInfoButton);
            this.Controls.Add((Control)this.m_EntryLabel);
            this.Controls.Add((Control)this.m_CategoryLabel);
            this.Controls.Add((Control)this.m_MaterialTreeButton);
            this.Controls.Add((Control)this.m_UsedMaterialButton);
            this.Controls.Add((Control)this.m_ArrowButton);
            this.Name = "AECMaterialSelector";
            this.Load += new EventHandler(this.AECMaterialSelectorExt_Load);
            this.Leave += new EventHandler(this.AECMaterialSelectorExt_Leave);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Arguments for events with objects
        /// </summary>
        public class ObjectEventArgs : EventArgs
        {
            /// <summary>
            /// Payload is settable, so OnGetPoly handlers can swap in a different object for
            /// cmdCreateMaterialByData_Click to read.
            /// </summary>
            private object m_Arguments;

            /// <summary>Constructor</summary>
            public ObjectEventArgs(object arguments)
            {
                this.Arguments = arguments;
            }

            /// <summary>
            /// Arguments
            /// </summary>
            public object Arguments
            {
                get
                {
                    return this.m_Arguments;
                }
                set
                {
                    this.m_Arguments = value;
                }
            }
        }

        /// <summary>
        /// Helper-Class to display materials in list box
        /// </summary>
        private class MaterialStringEntry
        {
            /// <summary>
            /// The ListBox shows ToString, that is Text, while Material is used when the entry is
            /// clicked.
            /// </summary>
            public AECMaterial Material;
            public string Text;

            public MaterialStringEntry(AECMaterial material, string text)
            {
                this.Material = material;
                this.Text = text;
            }

            /// <summary>
            /// Returns Text of material
            /// </summary>
            public override string ToString()
            {
                return this.Text;
            }
        }
    }
}
