/*
 * Provides a dialog page that edits a StoryTransferProperties object: the source story, how
 * objects are transferred and which foils go with them. OnInitDialogPage fills the story combo box
 * from the stories of the source story's parent building and seeds the category tree.
 * UpdateDialogData then copies values from the data object into the controls, or back again,
 * depending on its flag. The updatingDialogData flag blocks re-entry while that runs and while the
 * category buttons change check states. The category controls are enabled only for the Selection
 * transfer type, and the foil tree only when not all foils are transferred.
 */
#region Using Directives
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Settings;
using Brivelin.CyGUI.Base;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTree;
#endregion

namespace Brivelin.CyAEC.Model
{
	public partial class StoryTransferPropertiesPage : CyUserDialogPage
	{
		#region Constructors
		/// <summary>
		/// Delegates with false, so the full set of child controls is built.
		/// </summary>
		public StoryTransferPropertiesPage()
			: this(false)
		{
		}

		/// <summary>
		/// With preInitialize true, no child controls are created. Only the page size and title are
		/// loaded from the same "$this" resources that InitializeComponentCustom applies.
		/// </summary>
		public StoryTransferPropertiesPage(bool preInitialize)
		{
			if (preInitialize)
			{
				preInitialized = true;
				// The resources are read from this page's resource file, so the
				// pre-initialized size and title match the built page.
				System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(StoryTransferPropertiesPage));
				preInitSize = (Size)resources.GetObject("$this.Size");
				preInitText = resources.GetString("$this.Text");
			}
			else
			{
				// Creates every child control and applies its resource layout and event wiring.
				InitializeComponentCustom();
			}
		}
		#endregion


		#region Protected

		#region Protected Methods
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			// Owned components are released only on explicit disposal; base.Dispose runs in both
			// cases.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Acts only when Data is a StoryTransferProperties. It clears the combo first so a
		/// repeated init does not list names twice, then adds each story of the parent building by
		/// object name and gives the category tree the object transfer list. If the source story's
		/// parent is not a BBuilding, the combo stays empty. The base handler runs last in every
		/// case.
		/// </summary>
		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			StoryTransferProperties props = Data as StoryTransferProperties;
			if (props != null)
			{
				_storyTransfer.Items.Clear();

				BBuilding building = props.SourceStory.Parent as BBuilding;
				if (building != null)
				{
					// These names must match the keys UpdateDialogData uses to look up
					// building.Stories when reading the selection back.
					foreach (BStory story in building.Stories)
					{
						int index = _storyTransfer.Items.Add(story.Props.ObjectName);
					}
				}

				_objectCategories.Initialize(props.ObjectTransferList);
			}
			base.OnInitDialogPage(sender, e);
		}

		/// <summary>
		/// A false flag copies the data object into the controls and returns UpdatedDialog. A true
		/// flag copies the controls into the data object and returns UpdatedDataObject. Both paths
		/// then re-evaluate which controls are enabled. The method returns NotApplicable while an
		/// update or a category button action is running, and DataObjectIsInvalidType, changing
		/// nothing, when Data is not a StoryTransferProperties.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			//We should not be changing the selection while the page is updating
			if (updatingDialogData)
			{
				return UpdateDialogDataResult.NotApplicable;
			}

			//Don't change the data object if it's not the appropriate type
			StoryTransferProperties properties = Data as StoryTransferProperties;
			if (properties == null)
			{
				return UpdateDialogDataResult.DataObjectIsInvalidType;
			}

			// Set before any control is touched, so any nested call to this method while the
			// controls change returns NotApplicable instead of recursing.
			updatingDialogData = true;
			UpdateDialogDataResult dialogResult = UpdateDialogDataResult.Unknown;

			//Update the values on the dialog page
			if (updateDialogData == false)
			{
				// Selects the story by name; this relies on OnInitDialogPage having filled the
				// combo with the same names.
				_storyTransfer.SelectedItem = properties.SourceStory.Props.ObjectName;
				// The enum is stored as its integer, matching the DataValues 0, 1 and 2 given to
				// the option items.
				_storyTransferType.Value = (int)properties.ObjectTransfer;
				// Item 0 means transfer all foils and item 1 means only the checked ones; for
				// example, FoilTransferAll false selects value 1.
				_foilTransferRadio.Value = properties.FoilTransferAll ? 0 : 1;

				//Create the foil list
				_foilList.Nodes.Clear();
				// Counts the nodes added so far, so the first foil can be singled out.
				int n = 0;
				foreach (BFoil foil in properties.SourceStory.Foils.BaseObjectList)
				{
					// The key is the foil's GUID string, and Tag keeps the BFoil that
					// UpdateFoilTransferList later reads.
					UltraTreeNode treeNode = _foilList.Nodes.Add(foil.ObjectGuid.ToString(), foil.Name);
					treeNode.Override.NodeStyle = NodeStyle.CheckBox;
					// Every node starts checked whenever the dialog is refreshed from the data
					// object.
					treeNode.CheckedState = System.Windows.Forms.CheckState.Checked;
					treeNode.Tag = foil;
					//Reference Floor should be selected by default
					if (n == 0)
					{
						// The first foil stays checked but is disabled. With three foils only the
						// first node is disabled, and n ends at 3.
						treeNode.Enabled = false;
					}
					n++;
				}
				dialogResult = UpdateDialogDataResult.UpdatedDialog;
			}
			//Update data object from the dialog page
			else
			{
				//Update the source story from combobox
				BBuilding building = properties.SourceStory.Parent as BBuilding;
				if (building != null)
				{
					// Replaces the source story with the building's story whose name is selected,
					// the reverse of the name lookup in the other branch.
					properties.SourceStory = building.Stories[(string)_storyTransfer.SelectedItem];
				}

				// Casts the option value 0–2 back to the enum it was written from.
				properties.ObjectTransfer = (StoryTransferProperties.ObjectTransferType)_storyTransferType.Value;
				_objectCategories.UpdateCheckedState();

				// Radio value 0 gives true; value 1 gives false.
				properties.FoilTransferAll = (int)_foilTransferRadio.Value == 0;
				// The GUID list is rebuilt from scratch, so it ends up holding exactly the checked
				// root nodes, even when FoilTransferAll is true.
				properties.FoilTransferGuids.Clear();
				foreach (UltraTreeNode treeNode in _foilList.Nodes)
				{
					UpdateFoilTransferList(treeNode);
				}

				dialogResult = UpdateDialogDataResult.UpdatedDataObject;
			}

			//Update selective transfer
			_objectCategories.Enabled = properties.ObjectTransfer == StoryTransferProperties.ObjectTransferType.Selection;
			_expandAll.Enabled = properties.ObjectTransfer == StoryTransferProperties.ObjectTransferType.Selection;
			_collapseAll.Enabled = properties.ObjectTransfer == StoryTransferProperties.ObjectTransferType.Selection;
			_invertAll.Enabled = properties.ObjectTransfer == StoryTransferProperties.ObjectTransferType.Selection;

			//Foil
			_foilList.Enabled = !properties.FoilTransferAll;

			// Reset only on the path that set it; the early returns above never change the flag.
			updatingDialogData = false;
			return dialogResult;
		}
		#endregion


		#region Protected Methods - Overrides

		#endregion


		#region Protected Methods - State Maintenance

		#endregion


		#region Protected Methods - Event Handlers

		#endregion


		#region Protected Properties

		#endregion


		#region Protected Variables

		#endregion

		#endregion


		#region Private

		#region Private Methods - Event Handlers
		/// <summary>
		/// Reports a page change to the host whenever a foil node is checked.
		/// </summary>
		private void _foilList_NodeChecked(object sender, NodeEventArgs e)
		{
			OnDialogPageChanged(this, null);
		}

		/// <summary>
		/// Also reports a page change after a node's check state changes.
		/// </summary>
		private void _foilList_AfterCheckChange(object sender, NodeEventArgs e)
		{
			OnDialogPageChanged(this, null);
		}

		/// <summary>
		/// Checks every category. The flag makes any UpdateDialogData call made during the bulk
		/// change return NotApplicable.
		/// </summary>
		private void _expandAll_Click(object sender, EventArgs e)
		{
			updatingDialogData = true;

			_objectCategories.CheckAll(true);

			updatingDialogData = false;
		}

		/// <summary>
		/// Unchecks every category under the same guard.
		/// </summary>
		private void _collapseAll_Click(object sender, EventArgs e)
		{
			updatingDialogData = true;

			_objectCategories.CheckAll(false);

			updatingDialogData = false;
		}

		/// <summary>
		/// Flips each category's check state under the same guard.
		/// </summary>
		private void _invertAll_Click(object sender, EventArgs e)
		{
			updatingDialogData = true;

			_objectCategories.InvertAll();

			updatingDialogData = false;
		}

		/// <summary>
		/// Syncs one node into FoilTransferGuids. A null node, a null or non-BFoil Tag, or Data of
		/// another type is ignored. Checked adds the GUID, unchecked removes it, and the
		/// indeterminate state changes nothing.
		/// </summary>
		private void UpdateFoilTransferList(UltraTreeNode treeNode)
		{
			if (treeNode == null || treeNode.Tag == null)
				return;

			StoryTransferProperties properties = Data as StoryTransferProperties;
			BFoil foil = treeNode.Tag as BFoil;

			if (properties != null && foil != null)
			{
				if (treeNode.CheckedState == System.Windows.Forms.CheckState.Checked)
				{
					// The Contains guard keeps each GUID in the list at most once.
					if (!properties.FoilTransferGuids.Contains(foil.ObjectGuid))
					{
						int index = properties.FoilTransferGuids.Add(foil.ObjectGuid);
					}
				}
				else if (treeNode.CheckedState == System.Windows.Forms.CheckState.Unchecked)
				{
					if (properties.FoilTransferGuids.Contains(foil.ObjectGuid))
					{
						properties.FoilTransferGuids.Remove(foil.ObjectGuid);
					}
				}
			}
		}
		#endregion


		#region Private Variables
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label _storyTransferLabel;
		/// <summary>
		/// Drop-down list of story object names, used as keys into building.Stories.
		/// </summary>
		private System.Windows.Forms.ComboBox _storyTransfer;
		private System.Windows.Forms.TabControl _tabControl;
		private System.Windows.Forms.TabPage _transferTab;
		private System.Windows.Forms.TabPage _foilTransferTab;
		/// <summary>
		/// Option items carry values 0–2 that map to ObjectTransferType.
		/// </summary>
		private Infragistics.Win.UltraWinEditors.UltraOptionSet _storyTransferType;
		/// <summary>
		/// Enabled only in Selection mode, together with the three buttons.
		/// </summary>
		private Brivelin.CyCore.Settings.CategoriesTree _objectCategories;
		/// <summary>
		/// Value 0 transfers all foils; value 1 only the checked ones.
		/// </summary>
		private Infragistics.Win.UltraWinEditors.UltraOptionSet _foilTransferRadio;
		/// <summary>
		/// One root checkbox node per foil of the source story.
		/// </summary>
		private Infragistics.Win.UltraWinTree.UltraTree _foilList;
		private System.Windows.Forms.Button _invertAll;
		private System.Windows.Forms.Button _collapseAll;
		/// <summary>
		/// Clicking _expandAll checks all categories and _collapseAll unchecks them; _invertAll
		/// inverts them.
		/// </summary>
		private System.Windows.Forms.Button _expandAll;
		#endregion


		#region Windows Form Designer generated code - added custom code
		/// <summary>
		/// Creates the controls, suspends layout and begins ISupportInitialize on them, sets
		/// properties and resource values, then ends init and resumes layout, so the changes apply
		/// in one pass.
		/// </summary>
		private void InitializeComponentCustom()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StoryTransferPropertiesPage));
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem5 = new Infragistics.Win.ValueListItem();
			this._storyTransfer = new System.Windows.Forms.ComboBox();
			this._storyTransferLabel = new System.Windows.Forms.Label();
			this._tabControl = new System.Windows.Forms.TabControl();
			this._transferTab = new System.Windows.Forms.TabPage();
			this._invertAll = new System.Windows.Forms.Button();
			this._collapseAll = new System.Windows.Forms.Button();
			this._expandAll = new System.Windows.Forms.Button();
			this._storyTransferType = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this._objectCategories = new Brivelin.CyCore.Settings.CategoriesTree();
			this._foilTransferTab = new System.Windows.Forms.TabPage();
			this._foilTransferRadio = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this._foilList = new Infragistics.Win.UltraWinTree.UltraTree();
			this._tabControl.SuspendLayout();
			this._transferTab.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._storyTransferType)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._objectCategories)).BeginInit();
			this._foilTransferTab.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._foilTransferRadio)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._foilList)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// _storyTransfer
			// 
			this._storyTransfer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this._storyTransfer, "_storyTransfer");
			this._storyTransfer.Name = "_storyTransfer";
			// 
			// _storyTransferLabel
			// 
			resources.ApplyResources(this._storyTransferLabel, "_storyTransferLabel");
			this._storyTransferLabel.Name = "_storyTransferLabel";
			// 
			// _tabControl
			// 
			this._tabControl.Controls.Add(this._transferTab);
			this._tabControl.Controls.Add(this._foilTransferTab);
			resources.ApplyResources(this._tabControl, "_tabControl");
			this._tabControl.Name = "_tabControl";
			this._tabControl.SelectedIndex = 0;
			// 
			// _transferTab
			// 
			this._transferTab.Controls.Add(this._invertAll);
			this._transferTab.Controls.Add(this._collapseAll);
			this._transferTab.Controls.Add(this._expandAll);
			this._transferTab.Controls.Add(this._storyTransferType);
			this._transferTab.Controls.Add(this._objectCategories);
			resources.ApplyResources(this._transferTab, "_transferTab");
			this._transferTab.Name = "_transferTab";
			this._transferTab.UseVisualStyleBackColor = true;
			// 
			// _invertAll
			// 
			resources.ApplyResources(this._invertAll, "_invertAll");
			this._invertAll.Name = "_invertAll";
			this._invertAll.UseVisualStyleBackColor = true;
			// Only the three buttons are wired here.
			this._invertAll.Click += new System.EventHandler(this._invertAll_Click);
			// 
			// _collapseAll
			// 
			resources.ApplyResources(this._collapseAll, "_collapseAll");
			this._collapseAll.Name = "_collapseAll";
			this._collapseAll.UseVisualStyleBackColor = true;
			this._collapseAll.Click += new System.EventHandler(this._collapseAll_Click);
			// 
			// _expandAll
			// 
			resources.ApplyResources(this._expandAll, "_expandAll");
			this._expandAll.Name = "_expandAll";
			this._expandAll.UseVisualStyleBackColor = true;
			this._expandAll.Click += new System.EventHandler(this._expandAll_Click);
			// 
			// _storyTransferType
			// 
			this._storyTransferType.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			// The values 0, 1 and 2 are what UpdateDialogData casts to and from
			// ObjectTransferType.
			valueListItem1.DataValue = 0;
			resources.ApplyResources(valueListItem1, "valueListItem1");
			valueListItem2.DataValue = 1;
			resources.ApplyResources(valueListItem2, "valueListItem2");
			valueListItem3.DataValue = 2;
			resources.ApplyResources(valueListItem3, "valueListItem3");
			this._storyTransferType.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3});
			this._storyTransferType.ItemSpacingVertical = 2;
			resources.ApplyResources(this._storyTransferType, "_storyTransferType");
			this._storyTransferType.Name = "_storyTransferType";
			// 
			// _objectCategories
			// 
			resources.ApplyResources(this._objectCategories, "_objectCategories");
			this._objectCategories.Name = "_objectCategories";
			// 
			// _foilTransferTab
			// 
			this._foilTransferTab.Controls.Add(this._foilTransferRadio);
			this._foilTransferTab.Controls.Add(this._foilList);
			resources.ApplyResources(this._foilTransferTab, "_foilTransferTab");
			this._foilTransferTab.Name = "_foilTransferTab";
			this._foilTransferTab.UseVisualStyleBackColor = true;
			// 
			// _foilTransferRadio
			// 
			this._foilTransferRadio.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			// The value 0 means all foils and the value 1 means checked foils only, as read in
			// UpdateDialogData.
			valueListItem4.DataValue = 0;
			resources.ApplyResources(valueListItem4, "valueListItem4");
			valueListItem5.DataValue = 1;
			resources.ApplyResources(valueListItem5, "valueListItem5");
			this._foilTransferRadio.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem4,
            valueListItem5});
			this._foilTransferRadio.ItemSpacingVertical = 2;
			resources.ApplyResources(this._foilTransferRadio, "_foilTransferRadio");
			this._foilTransferRadio.Name = "_foilTransferRadio";
			// 
			// _foilList
			// 
			resources.ApplyResources(this._foilList, "_foilList");
			this._foilList.Name = "_foilList";
			this._foilList.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.None;
			// 
			// StoryTransferPropertiesPage
			// 
			this.Controls.Add(this._tabControl);
			this.Controls.Add(this._storyTransfer);
			this.Controls.Add(this._storyTransferLabel);
			this.Name = "StoryTransferPropertiesPage";
			// The page's own size and title come from the "$this" resources, which the
			// pre-initializing constructor also reads.
			resources.ApplyResources(this, "$this");
			this._tabControl.ResumeLayout(false);
			this._transferTab.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this._storyTransferType)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._objectCategories)).EndInit();
			this._foilTransferTab.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this._foilTransferRadio)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._foilList)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
			// Applies the layout suspended above in a single pass.
			this.PerformLayout();

		}
		#endregion
		#endregion


	}
}
