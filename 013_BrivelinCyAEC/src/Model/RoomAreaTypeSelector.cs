/*
 * A drop-down button whose popup shows a tree of room-class groups from AECManager.AecTables and
 * lets the user pick one table entry. The tree is built only in EndInit through _Init, so it stays
 * empty until ISupportInitialize.EndInit is called. Header nodes carry a null Tag, and only
 * sub-group nodes carry a category FullPath, which is what becomes Entry. Setting Entry from code
 * only updates the button text. A mouse press on a tagged node stores its path, closes the popup
 * and raises EntryChanged. _lastSelectedNode links user selection and popup opening, so a reopened
 * popup highlights the last pick.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyAEC.Model
{
	/// <summary>
	/// Represents a combination of a <see cref="UltraDropDownButton"/>
	/// and a <see cref="TreeView"/> control for the selection of one single entry
	/// out of a hierarchical tree of <see cref="CyConfigCategory"/> instances.
	/// </summary>
	[ToolboxItem(true), DefaultEvent("EntryChanged")]
	public class RoomAreaTypeSelector : System.Windows.Forms.UserControl, System.ComponentModel.ISupportInitialize
	{
		/// <summary>
		/// Path of the selected category; it is either set by code through Entry or taken from the
		/// Tag of a pressed node.
		/// </summary>
		private string _entry;
		private System.Windows.Forms.TreeView _treeView;
		/// <summary>
		/// Last node committed by the user; it is cleared whenever Entry is set from code, so the
		/// next opening searches the tree for _entry instead.
		/// </summary>
		private System.Windows.Forms.TreeNode _lastSelectedNode;
		private Infragistics.Win.Misc.UltraDropDownButton _dropDownButton;
		private Infragistics.Win.Misc.UltraPopupControlContainer _popupControlContainer;
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Occurs when the user selected another entry and the property 'Entry' has changed.
		/// </summary>
		[Description("Occurs when the user selected another entry and the property 'Entry' has changed.")]
		public event EventHandler EntryChanged;

		/// <summary>
		/// Creates a new instance of <see cref="RoomAreaTypeSelector"/>.
		/// </summary>
		public RoomAreaTypeSelector()
			: base()
		{
			InitializeComponent();

			// The tree view is created outside the designer container, so Dispose has to release
			// it separately; it becomes the popup content of the drop-down button.
			_treeView = new TreeView();
			_treeView.Width = 350;
			_treeView.DoubleClick += new EventHandler(_treeView_DoubleClick);
			_treeView.KeyDown += new KeyEventHandler(_treeView_KeyDown);
			_treeView.MouseDown += new MouseEventHandler(_treeView_MouseDown);
			_popupControlContainer.PopupControl = _treeView;
			_dropDownButton.PopupItem = _popupControlContainer;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			// Needed because _treeView is not added to components, so components.Dispose does not
			// reach it.
			if (disposing && _treeView != null)
				_treeView.Dispose();
			base.Dispose(disposing);
		}

		/// <summary>
		/// ISupportInitialize.BeginInit() implementation.
		/// </summary>
		public void BeginInit ()
		{
		}

		/// <summary>
		/// ISupportInitialize.EndInit() implementation.
		/// </summary>
		public void EndInit ()
		{
			// This is the only place that builds the tree; without EndInit the tree stays empty
			// and both popup handlers return early.
			this._Init ();
		}

		#region MoreProperties

		/// <summary>
		/// Gets or sets the currently selected table entry.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public string Entry
		{
			set
			{
				_entry = value;
				// Setting Entry neither selects a tree node nor raises EntryChanged; it only
				// refreshes the button text through _SelectTableEntry.
				_lastSelectedNode = null;
				if (_entry != null)
					_SelectTableEntry ();
			}
			get
			{return(_entry);}
		}
		#endregion

		#region Private eventhandlers
		private void _popupControlContainer_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Sizing counts only the first root node's direct children. Example: ItemHeight 16 and
			// five children under the first root give (3 + 5) * 16 + 4 = 132 pixels.
			if (_treeView.Nodes.Count < 1)
				return;

			int height = 3;                            // one node for the root node plus 2 free rows
			TreeNode child = _treeView.Nodes[0];        // root node
			if (child != null)
				height += child.Nodes.Count;            // one node plus a free row for every child
			_treeView.Height = (_treeView.ItemHeight * height) + 4;	// ItemHeight plus a 4 px gap
		}

		private void _popupControlContainer_Opened(object sender, System.EventArgs e)
		{
			if (_treeView.Nodes.Count < 1)
				return;

			TreeNode root = _treeView.Nodes[0];
			if (!root.IsExpanded)
				root.Expand ();
			// A node picked by the user wins; otherwise the tree is searched for the path in
			// _entry, as after Entry was set from code.
			if (_lastSelectedNode != null)
				_treeView.SelectedNode = _lastSelectedNode;
			else
			{
				TreeNode found = _Find(_treeView.Nodes, _entry);
				if (found != null)
					_treeView.SelectedNode = found;
			}
			if (!_treeView.Focused)
				_treeView.Focus ();
		}

		private void _treeView_DoubleClick(object sender, System.EventArgs e)
		{
			_popupControlContainer.Close ();
		}
		private void _treeView_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// Selection is committed on mouse down, not on click or double click; a press on empty
			// space is ignored.
			TreeNode nodeAt = _treeView.GetNodeAt (e.Location);
			if (nodeAt != null)
			{
				_treeView.SelectedNode = nodeAt;
				_SelectNode ();
			}
		}
		private void _treeView_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
				case Keys.Escape:
					// Escape closes the popup without changing Entry, because only _SelectNode
					// writes it.
					_popupControlContainer.Close ();
					break;
			}
		}
		/// <summary>
		/// Fires the EntryChanged event, if at least one <see cref="System.EventHandler"/> is hooked up.
		/// </summary>
		/// <param name="e">Event data (empty).</param>
		protected virtual void FireEntryChanged(EventArgs e) 
		{
			if (EntryChanged != null)
				EntryChanged(this, e);
		}
		#endregion

		private void _Init ()
		{
			if (_treeView == null)
				return;
			if (AECManager.AecTables == null)
				return; // should not happen ...

			// Rebuilds from scratch, so a second EndInit replaces all nodes.
			_treeView.Nodes.Clear ();
			TreeNode rootInternal = null;
			TreeNode rootCommon = null;
			TreeNode rootUser = null;

			// Roots come from three groups of the room class category. A group missing its name or
			// description option yields no root, and its space-in-zone groups are then dropped
			// because _AddGroup returns on a null parent.
			CyConfigCategory roomClassSystem = AECManager.AecTables.Categories[AECManager.RoomClassCategory];
			if (roomClassSystem != null)
			{
				CyConfigCategory group = roomClassSystem.Categories[AECManager.GroupSystemInternalCategory];
				if (group != null)
					rootInternal = _Create(group);
				if (rootInternal != null)
					_treeView.Nodes.Add(rootInternal);

				group = roomClassSystem.Categories[AECManager.GroupSystemCommonCategory];
				if (group != null)
					rootCommon = _Create(group);
				if (rootCommon != null)
					_treeView.Nodes.Add(rootCommon);

				group = roomClassSystem.Categories[AECManager.GroupSystemUserCategory];
				if (group != null)
					rootUser = _Create(group);
				if (rootUser != null)
					_treeView.Nodes.Add(rootUser);
			}

			CyConfigCategory spaceInZoneGroup = AECManager.AecTables.Categories[AECManager.SpaceInZoneGroupCategory];
			if (spaceInZoneGroup != null)
			{
				// Internal
				_AddGroup(rootInternal, spaceInZoneGroup.Categories[AECManager.GroupSystemInternalCategory]);
				// Seven space-in-zone categories hang under the internal root; the common and user
				// roots get one each.
				_AddGroup(rootInternal, spaceInZoneGroup.Categories[AECManager.ExtensionCategory]);
				_AddGroup(rootInternal, spaceInZoneGroup.Categories[AECManager.InstallationCategory]);
				_AddGroup(rootInternal, spaceInZoneGroup.Categories[AECManager.DomesticCategory]);
				_AddGroup(rootInternal, spaceInZoneGroup.Categories[AECManager.SupplyCategory]);
				_AddGroup(rootInternal, spaceInZoneGroup.Categories[AECManager.DisposalCategory]);
				_AddGroup(rootInternal, spaceInZoneGroup.Categories[AECManager.LoadBearingCategory]);
				// Common
				_AddGroup(rootCommon, spaceInZoneGroup.Categories[AECManager.GroupSystemCommonCategory]);
				// User
				_AddGroup(rootUser, spaceInZoneGroup.Categories[AECManager.GroupSystemUserCategory]);
			}

			// Expand internal group by default.
			if (rootInternal != null)
			{
				rootInternal.Expand ();
			}
		}
		private void _AddGroup (TreeNode parent, CyConfigCategory aecGroup)
		{
			if (parent == null || aecGroup == null)
				return;
			// A group without a class option is skipped together with all its sub-groups.
			CyConfigOption classOption = aecGroup.Options[AECManager.ClassOption];
			if (classOption == null)
				return;

			// The group header gets a null tag, so pressing it commits nothing; only its
			// sub-groups, tagged with their FullPath, are selectable.
			TreeNode root = _Create (string.Format (Resource.RoomClassGroupTypeDescription, aecGroup.ItemName, classOption.Value as string), null);
			if (root == null)
				return;

			parent.Nodes.Add(root);

			foreach (CyConfigCategory aecSubGroup in aecGroup.Categories)
			{
				CyConfigOption option = aecSubGroup.Options[AECManager.ClassOption];
				if (option == null)
					continue;
				TreeNode child = _Create (string.Format (Resource.RoomClassGroupTypeDescription, aecSubGroup.ItemName, option.Value as string), aecSubGroup.FullPath);
				if (child == null)
					continue;
				root.Nodes.Add (child);
			}
		}
		private void _SelectNode()
		{
			if (_treeView.SelectedNode == null)
				return;
			// Pressing the node already committed again does nothing, so EntryChanged fires only
			// on a real change.
			if (_treeView.SelectedNode == _lastSelectedNode)
				return;
			string tag = _treeView.SelectedNode.Tag as string;
			if (tag == null)
				return;

			_entry = tag;
			// A node's Name equals its display text (see _Create), so the button shows the same
			// label as the tree.
			_dropDownButton.Text = _treeView.SelectedNode.Name;
			_lastSelectedNode = _treeView.SelectedNode;
			_popupControlContainer.Close ();

			// Handlers receive null rather than EventArgs.Empty.
			FireEntryChanged(null);
		}
		private TreeNode _Create(CyConfigCategory category)
		{
			if (category == null)
				return (null);
			CyConfigOption nameOption = category.Options[AECManager.NameOption];
			CyConfigOption descriptionOption = category.Options[AECManager.DescriptionOption];
			if (nameOption == null || descriptionOption == null)
				return (null);
			string text = string.Format(Resource.RoomClassGroupNameDesc, nameOption.Value, descriptionOption.Value);
			TreeNode result = new TreeNode(text);
			result.Name = text;
			// Root nodes built from a category carry no tag and so cannot be selected.
			result.Tag = null;
			return result;
		}
		private TreeNode _Create(string text, object tag)
		{
			TreeNode result = new TreeNode(text);
			result.Name = text;
			result.Tag = tag;
			return result;
		}
		/// <summary>
		/// Depth-first search that checks a node's descendants before the node itself and compares
		/// tags case-insensitively. It returns the first match, or null for an empty collection or
		/// a null tag.
		/// </summary>
		private TreeNode _Find (TreeNodeCollection collection, string tag)
		{
			if (collection == null || collection.Count == 0 || tag == null)
				return (null);

			foreach (TreeNode child in collection)
			{
				TreeNode found = _Find (child.Nodes, tag);
				if (found != null)
					return found;
				if (child.Tag == null)
					continue;
				string nodeTag = child.Tag as string;
				if (nodeTag == null)
					continue;
				if (string.Compare(nodeTag, tag, true /*ignoreCase*/) == 0)
					return child;
			}

			return null;
		}
		private void _SelectTableEntry ()
		{
			if (_dropDownButton == null)
				return;
			if (AECManager.AecTables == null)
				return; // should not happen ...

			// Uses the same label format as the tree's sub-group nodes, so an entry set from code
			// and one picked in the tree read alike; an unknown path or a missing class value
			// leaves the text unchanged.
			CyConfigCategory  hit = AECManager.AecTables.FindCategory (_entry);
			if (hit == null)
				return;
			CyConfigOption option = hit.Options[AECManager.ClassOption];
			if (option == null)
				return;
			if (option.Value == null)
				return;
			_dropDownButton.Text = string.Format (Resource.RoomClassGroupTypeDescription, hit.ItemName, option.Value as string);
		}
		/// <summary>
		/// Required method for Designer support.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RoomAreaTypeSelector));
			this._dropDownButton = new Infragistics.Win.Misc.UltraDropDownButton();
			this._popupControlContainer = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
			this.SuspendLayout();
			// 
			// _dropDownButton
			// 
			resources.ApplyResources(this._dropDownButton, "_dropDownButton");
			this._dropDownButton.Name = "_dropDownButton";
			this._dropDownButton.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
			// 
			// _popupControlContainer
			// 
			this._popupControlContainer.Opened += new System.EventHandler(this._popupControlContainer_Opened);
			this._popupControlContainer.Opening += new System.ComponentModel.CancelEventHandler(this._popupControlContainer_Opening);
			// 
			// RoomAreaTypeSelector
			// 
			this.Controls.Add(this._dropDownButton);
			this.Name = "RoomAreaTypeSelector";
			resources.ApplyResources(this, "$this");
			this.ResumeLayout(false);

		}
	}
}
