/*
 * Shows a two-level check tree in which each top node is a category from Application.CategoryDict
 * and each child is a type. A child is checked when its type is visible and unchecked when the
 * type is in the bound ViewVisibleCategories' ExcludedTypes. UpdateDialogData(false) builds the
 * tree from that list, and UpdateDialogData(true) rebuilds the list from the unchecked children.
 * Extern_Init clears the tree before filling it, because the fill branch only adds nodes. The
 * AfterCheck handler keeps parent and child states consistent, and _guard stops it from reacting
 * to its own changes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Collections;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.Misc;

namespace Brivelin.CyCore.Settings
{
	/// <summary>
	/// Default spec page.
	/// </summary>
	public class ViewVisibleCategoriesPage : Brivelin.CyGUI.Base.CyUserDialogPage
	{
        private UltraGroupBox _ultraGroupBoxTypes;
		private UltraTree _ultraTreeTypes;
		private System.ComponentModel.IContainer components;

        /// <summary>
        /// Set while the code changes check states itself, so the AfterCheck events those changes
        /// raise are ignored instead of cascading again.
        /// </summary>
        private bool _guard;
		
		/// <summary>
		/// Constructor.
		/// </summary>
		public ViewVisibleCategoriesPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Handles the after check.
		/// </summary>
		/// <param name="sender">Sender.</param>
		/// <param name="e">Args.</param>
		private void OnUltraTreeTypesAfterCheck(object sender, NodeEventArgs e)
		{
            if (_guard) // prevent endless loops
			{
				return;				
			}

			UltraTreeNode node = e.TreeNode;
			if (node == null)
			{
				return;
			}

			// lock grads
            _guard = true;
            
			// adjust the children
			if (node.Nodes.Count > 0)
			{
				// A parent's state is copied to every child; the guard stops each child's own
				// AfterCheck from recomputing the parent in turn.
				foreach (UltraTreeNode n in node.Nodes)
				{
					if (n.CheckedState != node.CheckedState)
					{
						n.CheckedState = node.CheckedState;
					}
				}
			}
			else // adjust the parent
			{
				// A leaf recomputes its parent from all its siblings: three children with two
				// Checked and one Unchecked give Indeterminate, all Checked give Checked, and all
				// Unchecked give Unchecked. A top-level node with no children has no parent, so
				// nothing changes.
				UltraTreeNode parent = node.Parent;

				bool allChecked = true;
				bool noneChecked = true;
				if (parent != null)
				{
					if (parent.Nodes.Count > 0)
					{						
						foreach (UltraTreeNode n in parent.Nodes)
						{
							if (n.CheckedState == CheckState.Checked)
							{
								noneChecked = false;
							}
							else if (n.CheckedState == CheckState.Unchecked)
							{
								allChecked = false;
							}
						}

						if (allChecked)
						{
							parent.CheckedState = CheckState.Checked;
						}
						else if (noneChecked)
						{
							parent.CheckedState = CheckState.Unchecked;
						}
						else
						{
							parent.CheckedState = CheckState.Indeterminate;
						}
					}
				}
			}

            // unlock guard
            _guard = false;

			// raise changed event so that OK becomes enabled
			this.OnDialogPageChanged(this, null);
		}

        /// <summary>
        /// Sets a node to its info in the bo types.
        /// </summary>
        /// <param name="n">The node.</param>
        private void SetCheckStateForNode(UltraTreeNode n)
        {
            // Category nodes carry a null Tag, so only type nodes can change the list.
            if (n == null || n.Tag == null)
            {
                return; // no raw data
            }
            ViewVisibleCategories data = this.Data as ViewVisibleCategories;
            Type curType = n.Tag as Type;
            if (curType != null)
            {
                // When called from UpdateDialogData(true), the list has just been cleared, so only
                // the Unchecked branch adds entries. The Contains check keeps each type once, and
                // Indeterminate nodes change nothing.
                if (n.CheckedState == CheckState.Checked)
                {
                    if (data.ExcludedTypes.Contains(curType))
                    {
                        data.ExcludedTypes.Remove(curType);
                        return; 
                    }
                }
                else if (n.CheckedState == CheckState.Unchecked)
                {
                    if (!data.ExcludedTypes.Contains(curType))
                    {
                        data.ExcludedTypes.Add(curType);
                        return; 
                    }
                }
            }
        }
		
        /// <summary>
        /// Overriden to update the dialog data.
        /// </summary>
        /// <param name="updateDialogData">If true, update data from dialog, if not update dialog from data.</param>
        /// <returns>The update result.</returns>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// now add the dialog data items.                        
			if (updatingDialogData)
			{
				// A nested call made while a transfer is running does nothing.
				return UpdateDialogDataResult.NoOperation;
			}
			updatingDialogData = true;

			ViewVisibleCategories d = this.Data as ViewVisibleCategories;
			if (d == null)
			{
				updatingDialogData = false;
				return UpdateDialogDataResult.DataInvalid;
			}

            UpdateDialogDataResult res;

			if (!updateDialogData)
			{
                _guard = true; // lock changed

				// _guard is set, so assigning each node's state neither cascades nor raises the
				// page-changed event.
				foreach (StringObjectPair p in Application.CategoryDict)
				{
					if (p.Key != null && p.Value != null)
					{
						UltraTreeNode node = new UltraTreeNode(p.Key);
						node.Text = node.Key;
						node.Tag = null;
						node.Override.NodeStyle = NodeStyle.CheckBox;
						_ultraTreeTypes.Nodes.Add(node);

						TypeStringDictionary tsd = p.Value as TypeStringDictionary;
						if (tsd != null)
						{
							bool allChecked = true;
							bool noneChecked = true;

							foreach (TypeStringPair pair in tsd)
							{
								if (pair.Key != null && pair.Value != null)
								{
									UltraTreeNode n = new UltraTreeNode(pair.Value);
									n.Text = n.Key;
									// The Type is kept in the Tag so SetCheckStateForNode can map
									// the node back to it; the display string becomes the key and
									// the text.
									n.Tag = pair.Key;
									n.Override.NodeStyle = NodeStyle.CheckBox;
									n.Nodes.Clear();
									
									if (d.ExcludedTypes.Contains(pair.Key))
									{
										noneChecked = false;
										n.CheckedState = CheckState.Unchecked;
									}
									else
									{
										allChecked = false;
										n.CheckedState = CheckState.Checked;
									}					
	
									node.Nodes.Add(n);
								}
							}

							// noneChecked stays true only when no child type is excluded, which
							// gives a Checked parent. allChecked stays true only when every child
							// is excluded, which gives Unchecked, and a mix gives Indeterminate. A
							// category with no usable entries leaves both true and so shows
							// Checked.
							if (noneChecked)
							{
								node.CheckedState = CheckState.Checked;
							}
							else if (allChecked)
							{
								node.CheckedState = CheckState.Unchecked;
							}
							else
							{
								node.CheckedState = CheckState.Indeterminate;
							}
						}
					}
				}

                _guard = false; // unlock change

                res = UpdateDialogDataResult.DialogUpdated;
			}
			else
			{
				// The list is rebuilt only from the tree, so excluded types with no node are
				// dropped; the result is the unchecked child types in tree order.
				d.ExcludedTypes.Clear();
								
				// go thru and set nodes
				foreach (UltraTreeNode n in _ultraTreeTypes.Nodes)
				{
					SetCheckStateForNode(n);
					if (n.Nodes.Count > 0)
						foreach (UltraTreeNode c in n.Nodes)
						{
							SetCheckStateForNode(c);
						}
				}

                res = UpdateDialogDataResult.DataValidated;
			}
            updatingDialogData = false;
            return res;
		}

        /// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewVisibleCategoriesPage));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this._ultraGroupBoxTypes = new Infragistics.Win.Misc.UltraGroupBox();
            this._ultraTreeTypes = new Infragistics.Win.UltraWinTree.UltraTree();
            ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBoxTypes)).BeginInit();
            this._ultraGroupBoxTypes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._ultraTreeTypes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGroupBoxTypes
            // 
            resources.ApplyResources(this._ultraGroupBoxTypes, "ultraGroupBoxTypes");
            appearance1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance1.FontData, "appearance_FontData2");
            resources.ApplyResources(appearance1, "appearance2");
            appearance1.ForceApplyResources = "appearance_ForceApplyResources2";
            this._ultraGroupBoxTypes.Appearance = appearance1;
            this._ultraGroupBoxTypes.Controls.Add(this._ultraTreeTypes);
            this._ultraGroupBoxTypes.Name = "ultraGroupBoxTypes";
            // 
            // ultraTreeTypes
            // 
            resources.ApplyResources(this._ultraTreeTypes, "ultraTreeTypes");
            this._ultraTreeTypes.Name = "ultraTreeTypes";
            this._ultraTreeTypes.AfterCheck += new Infragistics.Win.UltraWinTree.AfterNodeChangedEventHandler(this.OnUltraTreeTypesAfterCheck);
            // 
            // ViewVisibleCategoriesPage
            // 
            this.Controls.Add(this._ultraGroupBoxTypes);
            this.Name = "ViewVisibleCategoriesPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBoxTypes)).EndInit();
            this._ultraGroupBoxTypes.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._ultraTreeTypes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

		}				

		/// <summary>
		/// Extern init function.
		/// </summary>
		/// <param name="props">Proerties</param>
		public void Extern_Init(ViewVisibleCategories props)
		{
			// Any exception from binding or filling is swallowed after its stack trace is logged
			// at debug level, which can leave the tree partly filled.
			try
			{
				SetDataReference(props);
				_ultraTreeTypes.Nodes.Clear();
				UpdateDialogData(false);
			}				
			catch(Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
			}
		}
	}
}
