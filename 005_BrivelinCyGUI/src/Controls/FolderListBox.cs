/*
 * Keeps an ordered list of folder paths in an owner-drawn list box, with a toolbar for adding,
 * removing, reordering and pruning folders. Every change is reported through PathListChanged with
 * a FolderListBoxEventArgs that gives the action and the affected item. Toolbar clicks, a
 * double-click to re-pick a folder, and RemoveInvalidFolders all edit the list box items directly
 * and then raise the event. After construction, updateToolbarDisplay is the only code that sets
 * button visibility and enabled state. It runs whenever flags, selection or order change.
 * Read-only items can't be removed, moved, edited or pruned, and a neighbour can't move past them.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Resources;

using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Windows.Forms;

namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    /// A user control combining a ListBox and ToolBar for path management.
    /// </summary>
    public class FolderListBox : System.Windows.Forms.UserControl
    {
        #region Properties
        /* Child controls are added in order of the Z-Axis */
        private System.Windows.Forms.FolderBrowserDialog ucPathBrowserDialog;
        private System.Windows.Forms.ImageList ucImageList;
        private System.Windows.Forms.ToolBar ucPathToolbar;
        private System.Windows.Forms.ToolBarButton ucCheckFoldersToolBarButton;
        private System.Windows.Forms.ToolBarButton ucAddFolderToolBarButton;
        private System.Windows.Forms.ToolBarButton ucRemoveFolderToolBarButton;
        private System.Windows.Forms.ToolBarButton ucMoveFolderUpToolBarButton;
        private System.Windows.Forms.ToolBarButton ucMoveFolderDownToolBarButton;
        private System.Windows.Forms.ListBox ucPathListBox;
        /// <summary>
        /// Holds the components that need disposing; in the designer code only the image list is
        /// registered with it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Records which toolbar buttons are visible. Change it only through ToolbarFlags so the
        /// buttons stay in step.
        /// </summary>
        private FolderListBoxToolbarFlags toolbarFlags;

        /// <summary>
        /// This is the full set of buttons; the parameterless constructor and the DefaultValue
        /// attribute on ToolbarFlags spell out the same combination.
        /// </summary>
        public const FolderListBoxToolbarFlags defaultToolbarFlags =
            FolderListBoxToolbarFlags.AddFolder |
            FolderListBoxToolbarFlags.RemoveFolder |
            FolderListBoxToolbarFlags.MoveUp |
            FolderListBoxToolbarFlags.MoveDown |
            FolderListBoxToolbarFlags.CheckFolders;
        /// <summary>
        /// One layout shared by every drawn row: a single line, vertically centred. A path that
        /// doesn't fit is shortened with an ellipsis in the middle, keeping its end.
        /// </summary>
        private StringFormat stringformat;

        /// <summary>
        /// Shows every toolbar button.
        /// </summary>
        public FolderListBox() :
            this(FolderListBoxToolbarFlags.AddFolder |
            FolderListBoxToolbarFlags.RemoveFolder |
            FolderListBoxToolbarFlags.MoveUp |
            FolderListBoxToolbarFlags.MoveDown |
            FolderListBoxToolbarFlags.CheckFolders)
        {
        }
        public FolderListBox(FolderListBoxToolbarFlags toolbarFlags)
        {
            // Must run first, because it creates the list box and buttons that the following lines
            // and the ToolbarFlags setter use.
            InitializeComponent();

            // Owner drawing sends every row through ucPathListBox_DrawItem, which needs the string
            // format built next.
            ucPathListBox.DrawMode = DrawMode.OwnerDrawFixed;
            this.stringformat = new StringFormat();
            this.stringformat.FormatFlags = StringFormatFlags.NoWrap;
            this.stringformat.Trimming = StringTrimming.EllipsisPath;
            this.stringformat.Alignment = StringAlignment.Near;
            this.stringformat.LineAlignment = StringAlignment.Center;

            // Goes through the setter so updateToolbarDisplay applies visibility. If the requested
            // flags equal the field's zero default, the setter returns early and the buttons keep
            // the visibility loaded from resources.
            this.ToolbarFlags = toolbarFlags;
        }
        #endregion

        #region Properties
        /// <summary>
        /// AllowDuplicates property.
        /// </summary>
        [System.ComponentModel.Category("Folders")]
        [System.ComponentModel.DefaultValue(true)]
        [System.ComponentModel.Description("Gets/Sets whether or not duplicate folders are allowed.")]
        public bool AllowDuplicates
        {
            get
            {
				return allowDuplicates;
            }
            set
            {
				allowDuplicates = value;
            }
        }
        /// <summary>
        /// Starts true, so any folder can be added any number of times until this is switched off.
        /// </summary>
        bool allowDuplicates = true;


        /// <summary>
        /// AllowItemMove property.
        /// </summary>
        [System.ComponentModel.Category("Folders")]
        [System.ComponentModel.Description("Gets/Sets whether or not the list of folders is sorted.")]
        [System.ComponentModel.DefaultValue(true)]
        public bool AllowItemMove
        {
            get
            {
				return allowItemMove;
            }
            set
            {
				allowItemMove = value;
				// Turning moves on forces the list to be unsorted, because a sorted list box would
				// put items back in order by itself. Turning moves off only hides the two buttons
				// and leaves sorting as it is.
				if (allowItemMove)
				{
					ucPathListBox.Sorted = false;
					this.ToolbarFlags |= FolderListBoxToolbarFlags.MoveUp;
					this.ToolbarFlags |= FolderListBoxToolbarFlags.MoveDown;
				}
				else
				{
					// Remove the MoveUp and MoveDown flags
					this.ToolbarFlags &= ~FolderListBoxToolbarFlags.MoveUp;
					this.ToolbarFlags &= ~FolderListBoxToolbarFlags.MoveDown;
				}
            }
        }
        /// <summary>
        /// Starts true, matching MoveUp and MoveDown being in the default flags. Only the setter
        /// touches sorting or flags; the field by itself does not.
        /// </summary>
        bool allowItemMove = true;

        /// <summary>
        /// ShowCheckBoxes property: whether the folders carry check boxes (the owner-drawn list
        /// draws none, so only false is shown as set).
        /// </summary>
        [System.ComponentModel.Category("Folders")]
        [System.ComponentModel.DefaultValue(false)]
        public bool ShowCheckBoxes
        {
            get { return showCheckBoxes; }
            set { showCheckBoxes = value; }
        }
        bool showCheckBoxes = false;


        /// <summary>
        /// MenuAllowMultiSelect property: whether several folders can be selected at once.
        /// </summary>
        [System.ComponentModel.Category("Folders")]
        [System.ComponentModel.DefaultValue(false)]
        public bool MenuAllowMultiSelect
        {
            // Only MultiExtended reads as true; MultiSimple and None also read as false. Setting
            // false always restores One.
            get { return ucPathListBox.SelectionMode == SelectionMode.MultiExtended; }
            set { ucPathListBox.SelectionMode = value ? SelectionMode.MultiExtended : SelectionMode.One; }
        }


        /// <summary>
        /// Gets the current collection of PathListItems.
        /// </summary>
        [System.ComponentModel.Category("Folders")]
        [System.ComponentModel.Description("The current collection of PathListItems.")]
        public System.Windows.Forms.ListBox.ObjectCollection PathListItems
        {
            get
            {
				// Returns the list box's own collection, so adding or removing through it changes
				// the list without raising PathListChanged.
				return ucPathListBox.Items;
            }
        }

        /// <summary>
        /// Sorted property.
        /// </summary>
        [System.ComponentModel.Category("Folders")]
        [System.ComponentModel.Description("Gets/Sets whether or not the list of folders is sorted.")]
        [System.ComponentModel.DefaultValue(false)]
        public bool Sorted
        {
            get
            {
				return ucPathListBox.Sorted;
            }
            set
            {
				ucPathListBox.Sorted = value;
				if (ucPathListBox.Sorted)
				{
					// Goes through AllowItemMove, so the MoveUp and MoveDown flags and their
					// buttons are removed when sorting is switched on.
					this.AllowItemMove = false;
				}
            }
        }

        /// <summary>
        /// Gets/Sets the display of the toolbar.
        /// </summary>
        [System.ComponentModel.Category("Folders")]
        [System.ComponentModel.Description("Indicating which toolbar items should not be visible.")]
        [System.ComponentModel.DefaultValue(FolderListBoxToolbarFlags.AddFolder |
            FolderListBoxToolbarFlags.RemoveFolder |
            FolderListBoxToolbarFlags.MoveUp |
            FolderListBoxToolbarFlags.MoveDown |
            FolderListBoxToolbarFlags.CheckFolders)]

        public FolderListBoxToolbarFlags ToolbarFlags
        {
            get
            {
                return this.toolbarFlags;
            }
            set
            {
                // When the flags are equal, the buttons are left untouched and the refresh is
                // skipped.
                if (this.toolbarFlags == value)
                {
                    return;
                }
                this.toolbarFlags = value;
                updateToolbarDisplay();
            }
        }
        #endregion

        #region Events

        /// <summary>
        /// Occurs when the property 'PathListItems' has changed.
        /// </summary>
        [System.ComponentModel.Description("Occurs when the property 'PathListItems' has changed.")]
        public event System.EventHandler PathListChanged;

        #endregion


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The base class disposes the child controls; components holds the image list.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Methods
        /// <summary>
        /// Removes folders which are not exist any more.
        /// </summary>
        public void RemoveInvalidFolders()
        {
            // Find invalid folders
            ArrayList deletableItems = new ArrayList();
            // Missing folders are only collected here, because removing inside this loop would
            // change the collection during its own enumeration.
            foreach (PathListItem item in ucPathListBox.Items)
            {
                // Null entries and read-only items are kept, even when their folder no longer
                // exists.
                if (item != null)
                {
                    if (!item.IsReadOnly)
                    {
                        // Directory.Exists also returns false for an empty or inaccessible path,
                        // so such entries are pruned too.
                        if (!System.IO.Directory.Exists(item.Path))
                        {
                            deletableItems.Add(item);
                        }
                    }
                }
            }

            // Remove invalid folders
            foreach (PathListItem item in deletableItems)
            {
                // The clone is taken before removal so each ItemRemoved event carries its own
                // copy. One event is raised per folder, so pruning three folders raises three
                // events.
                PathListItem removedItem = (PathListItem)item.Clone();
                this.ucPathListBox.Items.Remove(item);
                this.FirePathListChanged(
                    new FolderListBoxEventArgs(FolderListBoxAction.ItemRemoved, removedItem));
            }
        }
        #endregion // Misc methods

        #region Events
        /// <summary>
        /// The argument is a FolderListBoxEventArgs; subscribers can cast e to read the action and
        /// item. Nothing is raised when no handler is attached.
        /// </summary>
        protected virtual void FirePathListChanged(EventArgs e)
        {
            if (this.PathListChanged != null)
            {
                // Invokes the delegates:
                this.PathListChanged(this, e);
            }
        }
        #endregion

        #region Control Events
        /// <summary>
        /// Dispatches on the clicked button; exactly one branch runs per click.
        /// </summary>
        private void ucPathToolbar_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
        {
            if (e.Button == this.ucAddFolderToolBarButton)
            {
                // If the dialog is cancelled, nothing is added and no event is raised.
                if (this.ucPathBrowserDialog.ShowDialog() == DialogResult.OK)
                {
                    PathListItem item = new PathListItem(this.ucPathBrowserDialog.SelectedPath);
                    // When AllowDuplicates is false, a folder already in the list is not added again.
                    bool duplicate = false;
                    if (!this.allowDuplicates)
                    {
                        foreach (object existing in this.ucPathListBox.Items)
                        {
                            PathListItem existingItem = existing as PathListItem;
                            // The comparison ignores case, so with duplicates disallowed, C:\Data
                            // and c:\data count as the same folder. Entries that aren't a
                            // PathListItem are skipped.
                            if (existingItem != null && String.Compare(existingItem.Path, item.Path, true) == 0)
                            {
                                duplicate = true;
                                break;
                            }
                        }
                    }
                    if (!duplicate)
                    {
                        // The item is appended, or placed in sort order when Sorted is on, before
                        // ItemAdded is raised with the live entry.
                        int index = this.ucPathListBox.Items.Add(item);
                        this.FirePathListChanged(new FolderListBoxEventArgs(FolderListBoxAction.ItemAdded, item));
                    }
                }

            }
            else if (e.Button == this.ucRemoveFolderToolBarButton)
            {
                // The selected item is cloned before removal so ItemRemoved carries a copy.
                // updateToolbarDisplay enables this button only while a non-read-only item is
                // selected.
                PathListItem removedItem = (PathListItem) ((PathListItem) this.ucPathListBox.SelectedItem).Clone();
                this.ucPathListBox.Items.Remove(this.ucPathListBox.SelectedItem);
                FirePathListChanged(new FolderListBoxEventArgs(FolderListBoxAction.ItemRemoved, removedItem));
            }
            else if (e.Button == this.ucMoveFolderUpToolBarButton)
            {
                // Example: selected index 3 gives newIndex 2. Util.SwapListBoxItems decides
                // whether the swap happens. Only when it reports success does the selection follow
                // the item to index 2, the buttons refresh for the new neighbours, and ItemMoved
                // fire with the moved item.
                int newIndex = this.ucPathListBox.SelectedIndex - 1;
                if (Util.SwapListBoxItems(
                    this.ucPathListBox, this.ucPathListBox.SelectedIndex, newIndex))
                {
                    this.ucPathListBox.SelectedIndex = newIndex;
                    updateToolbarDisplay();
                    this.FirePathListChanged(new FolderListBoxEventArgs(FolderListBoxAction.ItemMoved,
                        (PathListItem) this.ucPathListBox.SelectedItem));
                }
            }
            else if (e.Button == this.ucMoveFolderDownToolBarButton)
            {
                // Mirrors the move-up branch with the target one below the selection, so index 3
                // becomes 4.
                int newIndex = this.ucPathListBox.SelectedIndex + 1;
                if (Util.SwapListBoxItems(
                    this.ucPathListBox, this.ucPathListBox.SelectedIndex, newIndex))
                {
                    this.ucPathListBox.SelectedIndex = newIndex;
                    updateToolbarDisplay();
                    this.FirePathListChanged(new FolderListBoxEventArgs(FolderListBoxAction.ItemMoved,
                        (PathListItem)this.ucPathListBox.SelectedItem));
                }
            }
            else if (e.Button == this.ucCheckFoldersToolBarButton)
            {
                this.RemoveInvalidFolders();
            }
        }
        /// <summary>
        /// Re-picks the folder of the selected item, if it isn't read-only, with the dialog opening
        /// at the item's current path.
        /// </summary>
        private void ucPathListBox_DoubleClick(object sender, System.EventArgs e)
        {
            if (this.ucPathListBox.SelectedItem != null)
            {
                PathListItem item = this.ucPathListBox.SelectedItem as PathListItem;
                if (item != null)
                {
                    if (!item.IsReadOnly)
                    {
                        this.ucPathBrowserDialog.SelectedPath = item.Path;
                        DialogResult r = this.ucPathBrowserDialog.ShowDialog();
                        // The dialog result isn't consulted. The item changes, and ItemChanged is
                        // raised, only when the dialog's path differs from the old one ignoring
                        // case. Re-choosing C:\Data as c:\data changes nothing.
                        if (String.Compare(this.ucPathBrowserDialog.SelectedPath, item.Path, true) != 0)
                        {
                            item.Path = this.ucPathBrowserDialog.SelectedPath;
                            FirePathListChanged(new FolderListBoxEventArgs(FolderListBoxAction.ItemChanged, item));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Keeps the enabled buttons in step with the new selection and its neighbours.
        /// </summary>
        private void ucPathListBox_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            updateToolbarDisplay();
        }

        private void ucPathListBox_DrawItem(object sender, System.Windows.Forms.DrawItemEventArgs e)
        {
            e.DrawBackground();
            PathListItem item = null;
            // The index is range-checked, so a draw request without a valid item paints only the
            // background and focus rectangle.
            if (e.Index >= 0)
            {
                if (e.Index < this.ucPathListBox.Items.Count)
                {
                    item = this.ucPathListBox.Items[e.Index] as PathListItem;
                }
            }
            if (item != null)
            {
                // Read-only folders are drawn in grey to set apart the entries that can't be
                // edited, moved or removed.
                Brush textBrush = item.IsReadOnly ? Brushes.DimGray : Brushes.Black;
                e.Graphics.DrawString(item.Path, e.Font, textBrush, e.Bounds, this.stringformat);
            }
            e.DrawFocusRectangle();
        }
        #endregion

        #region Private helper functions
        /// <summary>
        /// Visibility follows ToolbarFlags alone. Enabled state follows the selection and is
        /// computed even for hidden buttons.
        /// </summary>
        private void updateToolbarDisplay()
        {
            if ((this.toolbarFlags & FolderListBoxToolbarFlags.AddFolder) != 0)
            {
                this.ucAddFolderToolBarButton.Visible = true;
            }
            else
            {
                this.ucAddFolderToolBarButton.Visible = false;
            }

            if ((this.toolbarFlags & FolderListBoxToolbarFlags.RemoveFolder) != 0)
            {
                this.ucRemoveFolderToolBarButton.Visible = true;
            }
            else
            {
                this.ucRemoveFolderToolBarButton.Visible = false;
            }

            if ((this.toolbarFlags & FolderListBoxToolbarFlags.MoveUp) != 0)
            {
                this.ucMoveFolderUpToolBarButton.Visible = true;
            }
            else
            {
                this.ucMoveFolderUpToolBarButton.Visible = false;
            }

            if ((this.toolbarFlags & FolderListBoxToolbarFlags.MoveDown) != 0)
            {
                this.ucMoveFolderDownToolBarButton.Visible = true;
            }
            else
            {
                this.ucMoveFolderDownToolBarButton.Visible = false;
            }

            if ((this.toolbarFlags & FolderListBoxToolbarFlags.CheckFolders) != 0)
            {
                this.ucCheckFoldersToolBarButton.Visible = true;
            }
            else
            {
                this.ucCheckFoldersToolBarButton.Visible = false;
            }

            // default these to false
            this.ucRemoveFolderToolBarButton.Enabled = false;
            this.ucMoveFolderUpToolBarButton.Enabled = false;
            this.ucMoveFolderDownToolBarButton.Enabled = false;

            /* Enforce-rules:
             * If the currently selected item is ReadOnly, allow no actions
             * If the item before the current one is ReadOnly, prevent the 
             * MoveUp operation
             * If the item after the current one is ReadOnly, prevent the 
             * MoveDown operation 
             */
            PathListItem selItem = this.ucPathListBox.SelectedItem as PathListItem;
            // With no PathListItem selected, Remove, MoveUp and MoveDown all stay disabled. Add
            // and CheckFolders are never disabled by this method.
            if (selItem == null)
            {
                return;
            }

            int selIndex = this.ucPathListBox.SelectedIndex;
            if (selIndex < 0 || selIndex >= this.ucPathListBox.Items.Count)
            {
                return;
            }

            // A neighbour outside the list comes out as null, so the first item can't move up and
            // the last can't move down.
            PathListItem itemPreceding = (selIndex - 1) >= 0 ?
                 this.ucPathListBox.Items[selIndex - 1] as PathListItem : null;
 
            PathListItem itemAfter = (selIndex + 1) < this.ucPathListBox.Items.Count ?
                 this.ucPathListBox.Items[selIndex + 1] as PathListItem : null;

            // Example with [A, B (read-only), C]. Selecting C enables only Remove, because B above
            // is read-only and nothing lies below. Selecting B enables nothing. Selecting A
            // enables only Remove, because B below blocks MoveDown.
            if (!selItem.IsReadOnly)
            {
                this.ucRemoveFolderToolBarButton.Enabled = true;
            }
            else
            {
                return; // don't allow move up or move down of a readonly item
            }

            if (itemPreceding != null)
            {
                if (!itemPreceding.IsReadOnly)
                {
                    this.ucMoveFolderUpToolBarButton.Enabled = true;
                }
            }

            if (itemAfter != null)
            {
                if (!itemAfter.IsReadOnly)
                {
                    this.ucMoveFolderDownToolBarButton.Enabled = true;
                }
            }
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FolderListBox));
			this.ucPathBrowserDialog = new System.Windows.Forms.FolderBrowserDialog();
			this.ucImageList = new System.Windows.Forms.ImageList(this.components);
			this.ucPathToolbar = new System.Windows.Forms.ToolBar();
			this.ucCheckFoldersToolBarButton = new System.Windows.Forms.ToolBarButton();
			this.ucAddFolderToolBarButton = new System.Windows.Forms.ToolBarButton();
			this.ucRemoveFolderToolBarButton = new System.Windows.Forms.ToolBarButton();
			this.ucMoveFolderUpToolBarButton = new System.Windows.Forms.ToolBarButton();
			this.ucMoveFolderDownToolBarButton = new System.Windows.Forms.ToolBarButton();
			this.ucPathListBox = new System.Windows.Forms.ListBox();
			this.SuspendLayout();
			// 
			// ucPathBrowserDialog
			// 
			this.ucPathBrowserDialog.Description = resources.GetString("ucPathBrowserDialog.Description");
			this.ucPathBrowserDialog.SelectedPath = resources.GetString("ucPathBrowserDialog.SelectedPath");
			// 
			// ucImageList
			// 
			this.ucImageList.ImageSize = ((System.Drawing.Size)(resources.GetObject("ucImageList.ImageSize")));
			this.ucImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ucImageList.ImageStream")));
			this.ucImageList.TransparentColor = System.Drawing.Color.Magenta;
			// 
			// ucPathToolbar
			// 
			this.ucPathToolbar.AccessibleDescription = resources.GetString("ucPathToolbar.AccessibleDescription");
			this.ucPathToolbar.AccessibleName = resources.GetString("ucPathToolbar.AccessibleName");
			this.ucPathToolbar.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("ucPathToolbar.Anchor")));
			this.ucPathToolbar.Appearance = ((System.Windows.Forms.ToolBarAppearance)(resources.GetObject("ucPathToolbar.Appearance")));
			this.ucPathToolbar.AutoSize = ((bool)(resources.GetObject("ucPathToolbar.AutoSize")));
			this.ucPathToolbar.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("ucPathToolbar.BackgroundImage")));
			this.ucPathToolbar.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
																							 this.ucCheckFoldersToolBarButton,
																							 this.ucAddFolderToolBarButton,
																							 this.ucRemoveFolderToolBarButton,
																							 this.ucMoveFolderUpToolBarButton,
																							 this.ucMoveFolderDownToolBarButton});
			this.ucPathToolbar.ButtonSize = ((System.Drawing.Size)(resources.GetObject("ucPathToolbar.ButtonSize")));
			this.ucPathToolbar.Divider = false;
			this.ucPathToolbar.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("ucPathToolbar.Dock")));
			this.ucPathToolbar.DropDownArrows = ((bool)(resources.GetObject("ucPathToolbar.DropDownArrows")));
			this.ucPathToolbar.Enabled = ((bool)(resources.GetObject("ucPathToolbar.Enabled")));
			this.ucPathToolbar.Font = ((System.Drawing.Font)(resources.GetObject("ucPathToolbar.Font")));
			this.ucPathToolbar.ImageList = this.ucImageList;
			this.ucPathToolbar.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("ucPathToolbar.ImeMode")));
			this.ucPathToolbar.Location = ((System.Drawing.Point)(resources.GetObject("ucPathToolbar.Location")));
			this.ucPathToolbar.Name = "ucPathToolbar";
			this.ucPathToolbar.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("ucPathToolbar.RightToLeft")));
			this.ucPathToolbar.ShowToolTips = ((bool)(resources.GetObject("ucPathToolbar.ShowToolTips")));
			this.ucPathToolbar.Size = ((System.Drawing.Size)(resources.GetObject("ucPathToolbar.Size")));
			this.ucPathToolbar.TabIndex = ((int)(resources.GetObject("ucPathToolbar.TabIndex")));
			this.ucPathToolbar.TextAlign = ((System.Windows.Forms.ToolBarTextAlign)(resources.GetObject("ucPathToolbar.TextAlign")));
			this.ucPathToolbar.Visible = ((bool)(resources.GetObject("ucPathToolbar.Visible")));
			this.ucPathToolbar.Wrappable = ((bool)(resources.GetObject("ucPathToolbar.Wrappable")));
			this.ucPathToolbar.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.ucPathToolbar_ButtonClick);
			// 
			// ucCheckFoldersToolBarButton
			// 
			this.ucCheckFoldersToolBarButton.Enabled = ((bool)(resources.GetObject("ucCheckFoldersToolBarButton.Enabled")));
			this.ucCheckFoldersToolBarButton.ImageIndex = ((int)(resources.GetObject("ucCheckFoldersToolBarButton.ImageIndex")));
			this.ucCheckFoldersToolBarButton.Text = resources.GetString("ucCheckFoldersToolBarButton.Text");
			this.ucCheckFoldersToolBarButton.ToolTipText = resources.GetString("ucCheckFoldersToolBarButton.ToolTipText");
			this.ucCheckFoldersToolBarButton.Visible = ((bool)(resources.GetObject("ucCheckFoldersToolBarButton.Visible")));
			// 
			// ucAddFolderToolBarButton
			// 
			this.ucAddFolderToolBarButton.Enabled = ((bool)(resources.GetObject("ucAddFolderToolBarButton.Enabled")));
			this.ucAddFolderToolBarButton.ImageIndex = ((int)(resources.GetObject("ucAddFolderToolBarButton.ImageIndex")));
			this.ucAddFolderToolBarButton.Text = resources.GetString("ucAddFolderToolBarButton.Text");
			this.ucAddFolderToolBarButton.ToolTipText = resources.GetString("ucAddFolderToolBarButton.ToolTipText");
			this.ucAddFolderToolBarButton.Visible = ((bool)(resources.GetObject("ucAddFolderToolBarButton.Visible")));
			// 
			// ucRemoveFolderToolBarButton
			// 
			this.ucRemoveFolderToolBarButton.Enabled = ((bool)(resources.GetObject("ucRemoveFolderToolBarButton.Enabled")));
			this.ucRemoveFolderToolBarButton.ImageIndex = ((int)(resources.GetObject("ucRemoveFolderToolBarButton.ImageIndex")));
			this.ucRemoveFolderToolBarButton.Text = resources.GetString("ucRemoveFolderToolBarButton.Text");
			this.ucRemoveFolderToolBarButton.ToolTipText = resources.GetString("ucRemoveFolderToolBarButton.ToolTipText");
			this.ucRemoveFolderToolBarButton.Visible = ((bool)(resources.GetObject("ucRemoveFolderToolBarButton.Visible")));
			// 
			// ucMoveFolderUpToolBarButton
			// 
			this.ucMoveFolderUpToolBarButton.Enabled = ((bool)(resources.GetObject("ucMoveFolderUpToolBarButton.Enabled")));
			this.ucMoveFolderUpToolBarButton.ImageIndex = ((int)(resources.GetObject("ucMoveFolderUpToolBarButton.ImageIndex")));
			this.ucMoveFolderUpToolBarButton.Text = resources.GetString("ucMoveFolderUpToolBarButton.Text");
			this.ucMoveFolderUpToolBarButton.ToolTipText = resources.GetString("ucMoveFolderUpToolBarButton.ToolTipText");
			this.ucMoveFolderUpToolBarButton.Visible = ((bool)(resources.GetObject("ucMoveFolderUpToolBarButton.Visible")));
			// 
			// ucMoveFolderDownToolBarButton
			// 
			this.ucMoveFolderDownToolBarButton.Enabled = ((bool)(resources.GetObject("ucMoveFolderDownToolBarButton.Enabled")));
			this.ucMoveFolderDownToolBarButton.ImageIndex = ((int)(resources.GetObject("ucMoveFolderDownToolBarButton.ImageIndex")));
			this.ucMoveFolderDownToolBarButton.Text = resources.GetString("ucMoveFolderDownToolBarButton.Text");
			this.ucMoveFolderDownToolBarButton.ToolTipText = resources.GetString("ucMoveFolderDownToolBarButton.ToolTipText");
			this.ucMoveFolderDownToolBarButton.Visible = ((bool)(resources.GetObject("ucMoveFolderDownToolBarButton.Visible")));
			// 
			// ucPathListBox
			// 
			this.ucPathListBox.AccessibleDescription = resources.GetString("ucPathListBox.AccessibleDescription");
			this.ucPathListBox.AccessibleName = resources.GetString("ucPathListBox.AccessibleName");
			this.ucPathListBox.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("ucPathListBox.Anchor")));
			this.ucPathListBox.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("ucPathListBox.BackgroundImage")));
			this.ucPathListBox.ColumnWidth = ((int)(resources.GetObject("ucPathListBox.ColumnWidth")));
			this.ucPathListBox.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("ucPathListBox.Dock")));
			this.ucPathListBox.Enabled = ((bool)(resources.GetObject("ucPathListBox.Enabled")));
			this.ucPathListBox.Font = ((System.Drawing.Font)(resources.GetObject("ucPathListBox.Font")));
			this.ucPathListBox.HorizontalExtent = ((int)(resources.GetObject("ucPathListBox.HorizontalExtent")));
			this.ucPathListBox.HorizontalScrollbar = ((bool)(resources.GetObject("ucPathListBox.HorizontalScrollbar")));
			this.ucPathListBox.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("ucPathListBox.ImeMode")));
			this.ucPathListBox.IntegralHeight = ((bool)(resources.GetObject("ucPathListBox.IntegralHeight")));
			this.ucPathListBox.ItemHeight = ((int)(resources.GetObject("ucPathListBox.ItemHeight")));
			this.ucPathListBox.Location = ((System.Drawing.Point)(resources.GetObject("ucPathListBox.Location")));
			this.ucPathListBox.Name = "ucPathListBox";
			this.ucPathListBox.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("ucPathListBox.RightToLeft")));
			this.ucPathListBox.ScrollAlwaysVisible = ((bool)(resources.GetObject("ucPathListBox.ScrollAlwaysVisible")));
			this.ucPathListBox.Size = ((System.Drawing.Size)(resources.GetObject("ucPathListBox.Size")));
			this.ucPathListBox.TabIndex = ((int)(resources.GetObject("ucPathListBox.TabIndex")));
			this.ucPathListBox.Visible = ((bool)(resources.GetObject("ucPathListBox.Visible")));
			this.ucPathListBox.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.ucPathListBox_DrawItem);
			this.ucPathListBox.DoubleClick += new System.EventHandler(this.ucPathListBox_DoubleClick);
			this.ucPathListBox.SelectedIndexChanged += new System.EventHandler(this.ucPathListBox_SelectedIndexChanged);
			// 
			// FolderListBox
			// 
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.Controls.Add(this.ucPathListBox);
			this.Controls.Add(this.ucPathToolbar);
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.Name = "FolderListBox";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
			this.ResumeLayout(false);

		}
		#endregion

    }

    #region Classes
    /// <summary>
    /// Used to pass additional information when the folder list box changes.
    /// </summary>
    public class FolderListBoxEventArgs : EventArgs
    {
        private FolderListBoxAction m_action;
        private PathListItem m_item;

        /// <summary>
        /// With this constructor, Action is Unspecified and Item is null.
        /// </summary>
        public FolderListBoxEventArgs()
        {
            this.m_action=FolderListBoxAction.Unspecified;
            this.m_item=null;
        }

        /// <summary>
        /// Item is stored as given. In this file, removals pass a clone of the removed entry, while
        /// adds, moves and edits pass the live list entry.
        /// </summary>
        public FolderListBoxEventArgs(FolderListBoxAction action, PathListItem item)
        {
            this.m_action=action;
            this.m_item=item;
        }

        public FolderListBoxAction Action
        {
            get 
            {
                return m_action; 
            }
        }

        public PathListItem Item
        {
            get 
            {
                return m_item;
            }
        }
    }

    #endregion
}
