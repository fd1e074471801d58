using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections.Generic;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTree;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
	/// <summary>
	/// The CustomHatchSelector is a component(UserControl) that can be placed on a dialog to provide the user
	/// a simple customHatch selector tool.  It shows the name and a preview of the selected customHatch and
	/// provides a drop down tree of the defined customHatches, a drop down history list of the recently used
	/// customHatches and a button that brings up a WYSIWYG dialog to adjust the selected customHatch.
	/// Inherits from UserControl.
	/// </summary>
	[ToolboxItem(true)]
	[DefaultEvent("CustomHatchChanged")]
	public partial class CustomHatchSelector : UserControl, ISupportInitialize
	{
		#region Constructors //

		/// <summary>
		/// The constructor for CustomHatchSelector.
		/// </summary>
		public CustomHatchSelector()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// The tree and the history list are built in code rather than by the designer and are
			// hosted in the popup containers, so each drop down button opens its own popup.
			m_expTreeView = new UltraTree();
			m_expTreeView.Width = 350;
			m_expTreeView.DoubleClick += new EventHandler(ExpTreeView_DoubleClick);
			m_expTreeView.KeyDown += new KeyEventHandler(ExpTreeView_KeyDown);
			m_expTreeView.MouseDown += new MouseEventHandler(ExpTreeView_MouseDown);
			popExpTree.PopupControl = m_expTreeView;
			btnClickExpand.PopupItem = popExpTree;

			m_historyListBox = new System.Windows.Forms.ListBox();
			m_historyListBox.Width = 350;
			m_historyListBox.Height = 200;
			m_historyListBox.DoubleClick += new EventHandler(HistoryListBox_DoubleClick);
			m_historyListBox.KeyDown += new KeyEventHandler(HistoryListBox_KeyDown);
			m_historyListBox.MouseDown += new MouseEventHandler(HistoryListBox_MouseDown);
			popHistory.PopupControl = m_historyListBox;
			btnClickHistory.PopupItem = popHistory;
		}

		#endregion Constructors //

		#region Parameters //

		/// <summary>
		/// Hidden from the property grid because the value lives in the list passed to
		/// InitializeSelection, not in the control.
		/// </summary>
		[Browsable(false)]
		public CustomHatch CHatch
		{
			get
			{
				try
				{
					// Before InitializeSelection succeeds the list is null and the index is -1, so
					// this throws and a new default CustomHatch is returned each time; edits to
					// that instance are lost.
					return m_customHatchesList[m_indexOfHatch];
				}
				catch { return (new CustomHatch()); }
			} // End of get
		} // End of Parameter 'CHatch'

		#endregion Parameters //

		#region Methods Public //

		/// <summary>
		/// Method used to initialize the selection given a collection of CustomHatches
		/// and one specific CustomHatch in the colleciton to be the first selection
		/// on the ListBox's display.
		/// Parameters:
		/// chatchList - the collection of CustomHatches used for the selection.
		/// chatch - the initial CustomHatch for the first selection.
		/// </summary>
		public void InitializeSelection(List<CustomHatch> chatchList, CustomHatch chatch)
		{
			try
			{
				// IndexOf uses the list's equality test, so a hatch that is equal but not the same
				// instance still matches.
				int index = chatchList.IndexOf(chatch);
				if (index < 0)
				{
					// The exception is caught below and only logged, so an unknown hatch leaves
					// the previous selection in place.
					throw new BaseInvalidOperationException(
						   "CustomHatch.Selector.023: Initialize Selection: The given custom hatch '{0}' could not be found on the given collection.");
				}
				InitializeSelection(chatchList, index);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'InitializeSelection(List<CustomHatch>, CustomHatch)'

		/// <summary>
		/// Method used to initialize the selection given a collection of CustomHatches
		/// and one specific CustomHatch at the given index in the colleciton to be the first selection.
		/// on the ListBox's display.
		/// Parameters:
		/// chatchList - the collection of CustomHatches used for the selection.
		/// chatchIndex - the index of the initial CustomHatch for the first selection.
		/// </summary>
		public void InitializeSelection(List<CustomHatch> chatchList, int chatchIndex)
		{
			try
			{
				// Every bad input (null list, index out of range, null entry) is treated alike,
				// and the control keeps its earlier state.
				if ((chatchList != null) && (chatchIndex >= 0) && (chatchIndex < chatchList.Count) && (chatchList[chatchIndex] != null))
				{
					// The caller's list is kept, not copied; later selections write new instances
					// into that list at this index.
					m_customHatchesList = chatchList;
					m_indexOfHatch = chatchIndex;
					textName.Text = CHatch.Name;
					SetPreviewImage();
				}
				else
				{
					throw new BaseInvalidOperationException(
						   "CustomHatch.Selector.023: Initialize Selection: The given custom hatch '{0}' could not be found on the given collection.");
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'InitializeSelection(List<CustomHatch>, int)'

		#endregion Methods Public //

		#region Events Public //

		/// <summary>
		/// Occurs when the user selected another customHatch and the property 'CustomHatch'
		/// has changed.
		/// </summary>
		[Description("Occurs when the user selected another customHatch and the property 'CustomHatch' has changed.")]
		public event EventHandler CustomHatchChanged;

		protected virtual void FireCustomHatchChanged(EventArgs args)
		{
			// Adding to the used history and rebuilding the list happens whether or not anyone
			// has subscribed to CustomHatchChanged.
			if (CustomHatchChanged != null)
			{
				CustomHatchChanged(this, args);
			}

			if (CHatch != null)
			{
				DrawUtil.UsedCustomHatches.AddCustomHatchName(CHatch.HatchID);
				BuildHistoryListDropDownBox();
			}
		} // End of method 'FireCustomHatchChanged'

		#endregion Events Public //

		#region Events Private //

		/// <summary>
		/// The event call back for the button in the customHatch selector to activate the WYSIWYG
		/// dialog for the user to adjust the vistual customHatch selection. Once the user has
		/// finished with other selected values, the result is passed back through this function to
		/// the parameter value.  It will also be displayed on the control.
		/// Parameters:
		/// sender - the control that required this event call back.
		/// e - arguments for the event.
		/// </summary>
		private void UCustomHatchButton_Click(object sender, EventArgs e)
		{
			try
			{
				FormatCustomHatch();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'UCustomHatchButton_Click'

		private void FormatCustomHatch()
		{
			// The dialog works on a copy so that cancelling leaves the selected hatch untouched.
			CustomHatchDlg hatchDlg = new CustomHatchDlg(new CustomHatch(CHatch));

			if (hatchDlg.ShowDialog(this) == DialogResult.OK)
			{
				// On OK the values are copied into the instance already in the caller's list, so
				// the list entry keeps its identity.
				CHatch.CopyValuesFrom(hatchDlg.CHatch);
				textName.Text = CHatch.Name;
				FireCustomHatchChanged(null);
				SetPreviewImage();
			}
		} // End of method 'FormatCustomHatch'

		private void HandleExpandTreeResize(object sender, CancelEventArgs e)
		{
			try
			{
				// Opening the popup before the tree is built leaves its height unchanged.
				if (m_expTreeView.Nodes.Count < 1)
				{
					return;
				}
				UltraTreeNode currentNode = m_expTreeView.Nodes[0];

				if (currentNode != null)
				{
					// Get the total number of nodes (including subnodes)
					int totalNodes = SubNodeCount(currentNode);

					// Estimate the height of the tree (10 items max, if more then they will be shown via scrollbars)
					if (totalNodes > 10) totalNodes = 10;

					// Tree should have a minimum of 4 items (so we have some space for scrollbars)
					if (totalNodes < 4) totalNodes = 4;

					// Calculate height (30 pixels per line + 4 pixels)
					m_expTreeView.Height = 30 * totalNodes + 4;
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'HandleExpandTreeResize'

		/// <summary>
		/// Recursive function to determine the amount of nodes in a node (including subnodes of subnodes of subnodes etc..)
		/// </summary>
		/// <param name="inode">UltraTreeNode</param>
		/// <returns>Number of nodes</returns>
		private int SubNodeCount(UltraTreeNode inode)
		{
			// Children are counted at each level and the recursion then counts their children, so
			// the start node itself is not counted.
			int totalNodes = 0;
			foreach (UltraTreeNode newNode in inode.Nodes)
			{
				// Add the subnode itself
				totalNodes += 1;

				// Recursively add sub subnodes
				totalNodes += SubNodeCount(newNode);
			}
			return totalNodes;
		} // End of method 'SubNodeCount'

		private void HandleExpTreeOpened(object sender, EventArgs e)
		{
			try
			{
				// Throws when the tree is empty; the outer catch logs it.
				UltraTreeNode rootNode = m_expTreeView.Nodes[0];
				if (rootNode.Expanded == false)
				{
					rootNode.ExpandAll();
				}

				if (m_previousSelectedNode != null)
				{
					m_expTreeView.ActiveNode = m_previousSelectedNode;
				}
				else
				{
					try
					{
						// The lookup is by node key, and RecursiveCreateNewObject uses the display
						// name as the key, so two hatches with the same name cannot both be found
						// this way.
						UltraTreeNode findLastSelected = m_expTreeView.Nodes[CHatch.Name];
						if (findLastSelected != null)
						{
							m_expTreeView.ActiveNode = findLastSelected;
						}
					}
					catch
					{
						// Reached only when the key lookup throws, in which case the first hatch
						// leaf of the last tree build is activated.
						if (m_firsthatchNode != null)
						{
							m_expTreeView.ActiveNode = m_firsthatchNode;
						}
					}
				}

				if (m_expTreeView.Focused == false) m_expTreeView.Focus();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'HandleExpTreeOpened'

		private void PopHistory_DoubleClick(object sender, EventArgs e)
		{
			try
			{
				FormatCustomHatch();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'PopHistory_DoubleClick'

		private void ExpTreeView_DoubleClick(object sender, EventArgs e)
		{
			try
			{
				popExpTree.Close();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'ExpTreeView_DoubleClick'

		private void ExpTreeView_MouseDown(object sender, MouseEventArgs e)
		{
			try
			{
				UltraTreeNode selectedNode = m_expTreeView.GetNodeFromPoint(e.Location);
				if (selectedNode != null)
				{
					// A click selects only when some node is already active.
					if (m_expTreeView.ActiveNode != null)
					{
						m_expTreeView.ActiveNode = selectedNode;
						PopExpTree_ItemSelected_CustomHatch();
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'ExpTreeView_MouseDown'

		private void ExpTreeView_KeyDown(object sender, KeyEventArgs e)
		{
			try
			{
				if (e.KeyCode == Keys.Escape)
				{
					popExpTree.Close();
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'ExpTreeView_KeyDown'

		private void HistoryListBox_MouseDown(object sender, MouseEventArgs e)
		{
			try
			{
				// MouseDown reads the item that is already selected; the list box sets the
				// selection before this event runs.
				ListBox usedHistoryListBox = sender as ListBox;

				if (usedHistoryListBox != null)
				{
					CustomHatchListItem hatchItem = usedHistoryListBox.SelectedItem as CustomHatchListItem;
					if ((hatchItem != null) && (hatchItem.Hatch != null))
					{
						CustomHatch meHatch = new CustomHatch(hatchItem.Hatch);
						/// Important to write new instance in the array rather then
						/// the old instances. When writing to the old instances,
						/// the original item gets changed if the user plays around with
						/// hue, transparency, etc.
						m_customHatchesList[m_indexOfHatch] = meHatch;
						m_previousSelectedNode = null;
						textName.Text = meHatch.Name;
						popHistory.Close();

						FireCustomHatchChanged(null);
						return;
					}  // End of if check for hatchItem value //

					/// If Selected Member Was One The Built In Ones //
					String strItem = usedHistoryListBox.SelectedItem as String;
					if (strItem != null)
					{
						/// Process Reset History Command //
						if (String.Compare(
							ResourceHelper.GetString("CustomHatch.Selector.009: ResetHistory: Reset the history of used custom hatches list."),
							strItem, true) == 0)
						{
							popHistory.Close();
							UsedCustomHatches.SortCustomHatches(DrawUtil.UsedCustomHatches.UserCustomHatches);
							BuildHistoryListDropDownBox();
						}
							/// Process Clear History Command //
						else if (String.Compare(
							ResourceHelper.GetString("CustomHatch.Selector.006: ClearHistory: Clear the history of used custom hatches list."),
							strItem, true) == 0)
						{
							String strMsg = ResourceHelper.GetString(
								"CustomHatch.Selector.010: Verify Clear History: Are you sure that you want to Clear " +
								"the history of used custom hatches?");
							popHistory.Close();
							// The message box caption is taken from Parent, so the control must be
							// placed in a parent.
							if (MessageBox.Show(strMsg, this.Parent.Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
							{
								DrawUtil.UsedCustomHatches.UserCustomHatches.Clear();
								BuildHistoryListDropDownBox();
							}
						}  // End of if for Check If String Was One Of Built In Values //
					} // End of if check for strItem value //
				} // End of UsedHistoryListBox null check

				return;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
				return;
			}
			finally
			{
				// Runs on every exit, including the early return after a hatch is chosen.
				SetPreviewImage();
			}
		} // End of method 'HistoryListBox_MouseDown'

		/// <summary>
		/// The event call back for the drop down arrow button in the custom hatches combo box.
		/// Parameters:
		/// sender - the control that required this event call back.
		/// e - arguments for the event.
		/// </summary>
		private void BuildExpandHatchDropDownTree(object sender, System.EventArgs e)
		{
			try
			{
				BuildExpTreeView();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'BuildExpandHatchDropDownTree'

		private void HistoryListBox_KeyDown(object sender, KeyEventArgs e)
		{
			try
			{
				if (e.KeyCode == Keys.Escape)
				{
					popHistory.Close();
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'HistoryListBox_KeyDown'

		private void HistoryListBox_DoubleClick(object sender, EventArgs e)
		{
			try
			{
				popHistory.Close();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'HistoryListBox_DoubleClick'

		public void BeginInit() { }
		public void EndInit() { }

		#endregion Events Private //

		#region Methods Private //

		private CustomHatch GetHatchByGuid(System.Guid findID, CustomHatchCategory hatchCategory)
		{
			/// Here will be promptly returned if found within the direct subcategories. //
			foreach (CustomHatch searchHatch in hatchCategory.CHatchList)
			{
				// Hatches directly in this category are checked first, so a match at a shallower
				// level wins over one in a subcategory.
				if (object.Equals(searchHatch.HatchID, findID))
				{
					return searchHatch;
				}
			} // End of foreach check going through each object in collection //

			/// Recursive recall into the subfolders to all folder objects. //
			foreach (CustomHatchCategory searchCategory in hatchCategory)
			{
				CustomHatch foundHatch = GetHatchByGuid(findID, searchCategory);
				if (foundHatch != null)
				{
					return foundHatch;
				}
			} // End of foreach check going through each object in collection //

			/// Nothing found, so return NULL out of the function. //
			return null;
		} // End of method 'GetHatchByGuid(Guid, CustomHatchCategory)'

		/// <summary>
		/// A finding customHatch library overloaded to the CustomHatchLibrary that searches the entire customHatch tree for the Guid Reference ID.
		/// Parameters:
		/// findID - the Guid Reference ID to be found.
		/// Remarks:
		///  Will return a null under normal cases if the Guid could not be found in the customHatch tree.
		/// </summary>
		private CustomHatch GetCustomHatchByID(System.Guid findID)
		{
			return GetHatchByGuid(findID, DrawUtil.CHatchDatabase.RootHatchCategory);
		} // End of method 'GetCustomHatchByID(Guid)'

		private void BuildHistoryListDropDownBox()
		{
			try
			{
				/// Return If Not Assigned To The ComboBox Widget //
				if (m_historyListBox == null)
				{
					return;
				}

				/// Create a new list on each and every refresh.
				m_historyListBox.Items.Clear();

				/// Create lists to cross out those outdated items in the combo box.
				List<UsedCustomHatchItem> eliminatedItems = new List<UsedCustomHatchItem>();            // Items That Were Not Found
				// Items are walked on a copy because used entries whose hatch no longer exists are
				// removed from the real list afterwards.
				List<UsedCustomHatchItem> searchList = new List<UsedCustomHatchItem>();                    // Non-outdated items to be searched again
				searchList.AddRange(DrawUtil.UsedCustomHatches.UserCustomHatches);

				btnClickHistory.Enabled = true;
				// Shown numbering starts at 1 and counts only hatches that were found, so skipped
				// entries leave no gaps.
				int iEnumeratedCounter = 1;

				/// Populate The Items //
				foreach (UsedCustomHatchItem foundItem in searchList)
				{
					CustomHatch fHatch = GetCustomHatchByID(foundItem.HatchID);
					if (fHatch != null)
					{
						String strItem = iEnumeratedCounter.ToString() + " : " + fHatch.Name;
						int ipos = m_historyListBox.Items.Add(new CustomHatchListItem(fHatch, strItem));
						iEnumeratedCounter++;
					} // End of customHatchData null check //
					else
					{
						eliminatedItems.Add(foundItem);
					} // End of else check going through the items //
				} // End of foreach check going through collection //

				/// Added the extra menu options at the end of history only if //
				/// we added anything first on the first position of the list. //
				if (searchList.Count > 0)
				{
					String seperator = ResourceHelper.GetString(
						"CustomHatch.Selector.008: Separator: The separator between the list of used custom hatches and process ReSet or Clear commands.");
					m_historyListBox.Items.Add(seperator);

					/// The Reset Menu Item //
					String strItem = ResourceHelper.GetString(
						"CustomHatch.Selector.009: ResetHistory: Reset the history of used custom hatches list.");
					int ipos = m_historyListBox.Items.Add(strItem);

					/// The Clear Menu Item //
					strItem = ResourceHelper.GetString(
						"CustomHatch.Selector.006: ClearHistory: Clear the history of used custom hatches list.");
					m_historyListBox.Items.Add(strItem);
				}

				/// Calculate Item Heights //
				int iWHeight = 0;
				for (int iGotoPos = 0; iGotoPos < m_historyListBox.Items.Count; iGotoPos++)
				{
					iWHeight += m_historyListBox.GetItemHeight(iGotoPos);
				}
				// One extra item height is added; for example three items of 13 pixels give 39 +
				// 13 = 52.
				m_historyListBox.Height = iWHeight + m_historyListBox.ItemHeight;

				/// Clean Up Now Eliminated Items From The Used List //
				/// - Done in this order so that the old lists are not //
				///   referenced yet gotten underneath for deletion.   //
				foreach (UsedCustomHatchItem eliminateCustomHatch in eliminatedItems)
				{
					// Removed after the loop because the collection cannot be changed while it is
					// being enumerated.
					bool bSuccess = DrawUtil.UsedCustomHatches.UserCustomHatches.Remove(eliminateCustomHatch);
				} // End of foreach check for eliminated items

				/// Done For Optimization Of Not Scanning A 2nd if No Items.
				/// If there are no items, we need to kill everything in it AND reduce again!
				/// So that there is no glitch for the drop down gallery of this history.
				if (DrawUtil.UsedCustomHatches.UserCustomHatches.Count < 1)
				{
					m_historyListBox.Items.Clear();
					btnClickHistory.Enabled = false;
					m_historyListBox.Height = 0;
				}
			} // End of try
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			} // End of the catch block
		} // End of method 'BuildHistoryListDropDownBox'

		private void BuildExpTreeView()
		{
			try
			{
				/// Return If Not Assigned To The ComboBox Widget //
				if (m_expTreeView == null)
				{
					return;
				}
				m_expTreeView.Nodes.Clear();

				UltraTreeNode rootNode = RecursiveCreateNewObject(
					DrawUtil.CHatchDatabase.RootHatchCategory.Name,
					DrawUtil.CHatchDatabase.RootHatchCategory);

				m_expTreeView.Nodes.Add(rootNode);

				RecursiveCategorySearch(rootNode, DrawUtil.CHatchDatabase.RootHatchCategory);
				rootNode.ExpandAll();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			} // End of catch block
		} // End of method 'BuildExpTreeView'

		/// <summary>
		/// Recursively fills the given TreeNode with the subcategories and customHatches of a CustomHatch category.
		/// </summary>
		private void RecursiveCategorySearch(UltraTreeNode newTreeNode, CustomHatchCategory searchCategory)
		{

			// Reset on every recursive call, so after a full build it holds the first hatch of the
			// last category visited that has hatches, not the first one in the whole tree.
			m_firsthatchNode = null;
			try
			{
				/// Categories within a category, the time frequently spanned on this right here. //
				foreach (CustomHatchCategory nextCat in searchCategory)
				{
					UltraTreeNode subTreeNode = RecursiveCreateNewObject(nextCat.Name, nextCat);
					newTreeNode.Nodes.Add(subTreeNode);
					RecursiveCategorySearch(subTreeNode, nextCat);
				} // End of foreach check going through collection //

				/// Related customHatches within the parent category. //
				foreach (CustomHatch customHatchItem in searchCategory.CHatchList)
				{
					UltraTreeNode subTreeNode = RecursiveCreateNewObject(customHatchItem.Name, customHatchItem);
					newTreeNode.Nodes.Add(subTreeNode);

					if (m_firsthatchNode == null)
					{
						m_firsthatchNode = subTreeNode;
					}

					CustomHatchManagerDlg.CreatePreviewTreeBitmap(subTreeNode, customHatchItem);
				} // End of foreach check going through collection //
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'RecursiveCategorySearch'


		private void PopExpTree_ItemSelected_CustomHatch()
		{
			try
			{
				if (m_expTreeView.ActiveNode != null)
				{
					// Choosing the node already chosen again does nothing and does not fire the
					// change event.
					if (m_expTreeView.ActiveNode == m_previousSelectedNode)
					{
						return;
					}

					CustomHatch meHatch = m_expTreeView.ActiveNode.Tag as CustomHatch;

					if (meHatch != null)
					{
						/// Important to write new instance in the array rather then
						/// the old instances. When writing to the old instances,
						/// the original item gets changed if the user plays around with
						/// hue, transparency, etc.
						CustomHatch newHatch = new CustomHatch(meHatch);
						m_customHatchesList[m_indexOfHatch] = newHatch;
						textName.Text = newHatch.Name;
						m_previousSelectedNode = m_expTreeView.ActiveNode;

						popExpTree.Close();
						FireCustomHatchChanged(null);
						SetPreviewImage();
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'PopExpTree_ItemSelected_CustomHatch'

		/// <summary>
		/// A generic method for creating a TreeNode when given a name and an object that
		/// links to the given name as the TreeNodes name.
		/// </summary>
		private UltraTreeNode RecursiveCreateNewObject(String strName, object assoObject)
		{
			try
			{
				// The name serves as both key and text; HandleExpTreeOpened searches by this key.
				UltraTreeNode newTreeNode = new UltraTreeNode(strName);
				newTreeNode.Text = strName;
				newTreeNode.Tag = assoObject;
				return newTreeNode;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
				return null;
			}
		} // End of method 'RecursiveCreateNewObject'

		private void SetPreviewImage()
		{
			try
			{
				// A new bitmap sized to the current picture box is made each time, so a resized
				// preview is drawn at its new size.
				Image oldImage = pictPreview.Image as Image;
				pictPreview.Image = new Bitmap(pictPreview.Width, pictPreview.Height);
				if (oldImage != null)
				{
					oldImage.Dispose();
				}
				CHatch.DrawCustomHatch(pictPreview.Image as Bitmap, null);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			} // End of catch block
		} // End of method 'SetPreviewImage'

		#endregion Private //

		/// <summary>
		/// Control "Load" Event Trigger.
		/// </summary>
		private void CustomHatchSelector_Load(object sender, EventArgs e)
		{
			try
			{
				BuildExpTreeView();
				BuildHistoryListDropDownBox();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		} // End of method 'CustomHatchSelector_Load'

		#region Instance Variables //

		int m_indexOfHatch = -1;
		List<CustomHatch> m_customHatchesList = null;

		private UltraTree m_expTreeView = null;
		private UltraTreeNode m_firsthatchNode;
		private UltraTreeNode m_previousSelectedNode = null;
		private System.Windows.Forms.ListBox m_historyListBox = null;

		#endregion Instance Variables //
	} // End of class 'CustomHatchSelector'
} // End of namespace 'Brivelin.CyGUI.Drawing.CustomHatches'
