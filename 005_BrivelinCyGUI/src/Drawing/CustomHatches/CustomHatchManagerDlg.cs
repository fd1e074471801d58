/*
 * Shows the custom hatch database as a tree of directories and hatches and lets the user add,
 * rename, edit, delete, copy and paste entries. Each tree node's Tag holds the CHDirectory or
 * CustomHatch it shows, and every handler changes the tree node and the matching model collection
 * together. Button and context-menu enable states are worked out from the active node, the
 * directory's IsEditable flag and a static admin flag set through a hidden key combination. Copy
 * keeps a clone in copiedHatch, which paste later reads. The database is written on an OK close,
 * or on demand through the write and read buttons.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using A;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTree;
namespace Brivelin.CyGUI.Drawing.CustomHatches
{
	/// <summary>
	/// Button handlers and context-menu handlers are shared, so each action works the same way from
	/// either place.
	/// </summary>
	public class CustomHatchManagerDlg : CyDialog
	{
		/// <summary>
		/// Clipboard for copy and paste; null until the first copy, and paste stays disabled while
		/// it is null.
		/// </summary>
		private CustomHatch copiedHatch;

		/// <summary>
		/// Static, so once an admin login succeeds the mode holds for every instance of this
		/// dialog; nothing in this class sets it back to false.
		/// </summary>
		private static bool isAdminMode;

		private IContainer components;

		private UltraTree hatchTree;

		private UltraGroupBox directoryGroupBox;

		private UltraButton addDirectoryButton;

		private UltraButton renameDirectoryButton;

		private UltraButton deleteDirectoryButton;

		private UltraGroupBox hatchGroupBox;

		private UltraButton copyHatchButton;

		private UltraButton addHatchButton;

		private UltraButton editHatchButton;

		private UltraButton deleteHatchButton;

		private UltraButton pasteHatchButton;

		private ContextMenuStrip treeContextMenu;

		private ToolStripMenuItem addDirectoryMenuItem;

		private ToolStripMenuItem renameDirectoryMenuItem;

		private ToolStripMenuItem deleteDirectoryMenuItem;

		private ToolStripSeparator menuSeparator;

		private ToolStripMenuItem addHatchMenuItem;

		private ToolStripMenuItem editHatchMenuItem;

		private ToolStripMenuItem deleteHatchMenuItem;

		private ToolStripMenuItem copyHatchMenuItem;

		private ToolStripMenuItem pasteHatchMenuItem;

		private UltraGroupBox databaseGroupBox;

		private UltraButton writeDatabaseButton;

		private UltraButton readDatabaseButton;

		public CustomHatchManagerDlg()
		{
			InitializeComponent();
			// The tree is built only after InitializeComponent has created hatchTree.
			LoadTree();
		}

		private void LoadTree()
		{
			try
			{
				if (hatchTree == null)
				{
					return;
				}
				// Preview bitmaps are disposed before Clear so that rebuilding the tree does not
				// keep the old images alive.
				DisposeNodeImages(hatchTree.Nodes);
				hatchTree.Nodes.Clear();
				UltraTreeNode rootNode = new UltraTreeNode(DrawUtil.CHatchDatabase.RootDirectory.Name);
				// The root node's Tag is the database root, so handlers can treat it like any
				// other directory.
				rootNode.Tag = DrawUtil.CHatchDatabase.RootDirectory;
				int num = hatchTree.Nodes.Add(rootNode);
				AddDirectoryNodes(rootNode, DrawUtil.CHatchDatabase.RootDirectory);
				rootNode.Expanded = true;
				// Selecting the root raises AfterSelect, which refreshes the button states.
				hatchTree.Nodes[0].Selected = true;
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Recursive and depth-first: each directory's subdirectories are added before its hatches,
		/// so folders list above the hatches at every level. Each entry has its own try/catch, so
		/// one failing entry is logged and its siblings are still added.
		/// </summary>
		private void AddDirectoryNodes(UltraTreeNode parentNode, CHDirectory directory)
		{
			foreach (CHDirectory item in directory.Directories)
			{
				try
				{
					UltraTreeNode ultraTreeNode = new UltraTreeNode(item.Name);
					ultraTreeNode.Tag = item;
					int num = parentNode.Nodes.Add(ultraTreeNode);
					AddDirectoryNodes(ultraTreeNode, item);
				}
				catch (Exception value)
				{
					Logging.Log(this, "Error add chatchdirectory to chatch treeview: ", value, LoggingType.Error);
				}
			}
			foreach (CustomHatch item2 in directory.Hatches.CHatchList)
			{
				try
				{
					UltraTreeNode ultraTreeNode2 = new UltraTreeNode(item2.Name);
					ultraTreeNode2.Tag = item2;
					int num2 = parentNode.Nodes.Add(ultraTreeNode2);
					CreatePreviewTreeBitmap(ultraTreeNode2, item2);
				}
				catch (Exception value2)
				{
					Logging.Log(this, "Error add chatch to chatch treeview: ", value2, LoggingType.Error);
				}
			}
		}

		/// <summary>
		/// Sets the button states for the active node and then enables or disables the root's
		/// direct child directories. A hatch may be edited or deleted when its parent directory is
		/// editable or admin mode is on; it can always be copied. A directory's actions follow the
		/// same rule, with paste also needing copiedHatch.
		/// </summary>
		private void UpdateControlStates()
		{
			try
			{
				UltraTreeNode activeNode = hatchTree.ActiveNode;
				if (activeNode != null)
				{
					bool canEdit = false;
					CustomHatch customHatch = activeNode.Tag as CustomHatch;
					CHDirectory cHDirectory = activeNode.Tag as CHDirectory;
					if (customHatch != null)
					{
						CHDirectory cHDirectory2 = activeNode.Parent.Tag as CHDirectory;
						if ((cHDirectory2 != null && cHDirectory2.IsEditable) || isAdminMode)
						{
							canEdit = true;
						}
						else
						{
							canEdit = false;
						}
						deleteDirectoryButton.Enabled = false;
						renameDirectoryButton.Enabled = false;
						addDirectoryButton.Enabled = false;
						addHatchButton.Enabled = false;
						deleteHatchButton.Enabled = canEdit;
						editHatchButton.Enabled = canEdit;
						copyHatchButton.Enabled = true;
						pasteHatchButton.Enabled = false;
					}
					else if (cHDirectory != null)
					{
						bool flag = true;
						// The first child of the root is kept fixed: its delete and rename stay
						// off even in admin mode.
						if (hatchTree.Nodes[0].Nodes[0].Equals(activeNode))
						{
							flag = false;
						}
						// The three branches reduce to canEdit = IsEditable || isAdminMode.
						if (cHDirectory.IsEditable && !isAdminMode)
						{
							canEdit = true;
						}
						else if (isAdminMode)
						{
							canEdit = true;
						}
						else
						{
							canEdit = false;
						}
						if (!flag)
						{
							deleteDirectoryButton.Enabled = flag;
							renameDirectoryButton.Enabled = flag;
						}
						else
						{
							deleteDirectoryButton.Enabled = canEdit;
							renameDirectoryButton.Enabled = canEdit;
						}
						addDirectoryButton.Enabled = canEdit;
						addHatchButton.Enabled = canEdit;
						deleteHatchButton.Enabled = false;
						editHatchButton.Enabled = false;
						copyHatchButton.Enabled = false;
						// canEdit is reused here as the paste state: true only when editing is
						// allowed and something has been copied.
						if (canEdit && copiedHatch == null)
						{
							canEdit = false;
						}
						pasteHatchButton.Enabled = canEdit;
					}
				}
				// Only the root's direct children are checked; a non-editable top-level directory
				// is disabled unless IsAdmin is set.
				foreach (UltraTreeNode node in hatchTree.Nodes[0].Nodes)
				{
					CHDirectory cHDirectory3 = node.Tag as CHDirectory;
					if (cHDirectory3 != null)
					{
						if (!cHDirectory3.IsEditable & !IsAdmin)
						{
							node.Enabled = false;
						}
						else
						{
							node.Enabled = true;
						}
					}
				}
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Edits the first selected node if it is a hatch. The dialog gets a new CustomHatch built
		/// from the original, so a cancel leaves the original as it was.
		/// </summary>
		private void EditSelectedHatch()
		{
			if (hatchTree.SelectedNodes.Count <= 0)
			{
				return;
			}
			UltraTreeNode ultraTreeNode = hatchTree.SelectedNodes[0];
			if (!(ultraTreeNode.Tag is CustomHatch))
			{
				return;
			}
			CustomHatch customHatch = ultraTreeNode.Tag as CustomHatch;
			if (customHatch != null)
			{
				CHDirectory cHDirectory = ultraTreeNode.Parent.Tag as CHDirectory;
				CustomHatch customHatch2 = null;
				if (cHDirectory != null)
				{
					// Looks up the parent's stored entry so the edit can also be applied to what
					// Hatches.Find returns.
					customHatch2 = cHDirectory.Hatches.Find(customHatch);
				}
				CustomHatchDlg customHatchDlg = new CustomHatchDlg(new CustomHatch(customHatch));
				if (customHatchDlg.ShowDialog(this) == DialogResult.OK)
				{
					// On OK the values go into the object in the node's Tag. The node's text and
					// preview are then refreshed from the dialog's result.
					customHatch.CopyValuesFrom(customHatchDlg.CHatch);
					ultraTreeNode.Text = customHatch.Name;
					ultraTreeNode.Tag = customHatch;
					CreatePreviewTreeBitmap(ultraTreeNode, customHatchDlg.CHatch);
					if (customHatch2 != null)
					{
						customHatch2.CopyValuesFrom(customHatchDlg.CHatch);
					}
				}
			}
		}

		private void hatchTree_AfterSelect(object sender, SelectEventArgs e)
		{
			UpdateControlStates();
		}

		private void hatchTree_DoubleClick(object sender, EventArgs e)
		{
			EditSelectedHatch();
		}

		/// <summary>
		/// Right click only. It selects the node under the cursor, sets the context-menu items by
		/// the same rules UpdateControlStates uses for the buttons, and then shows the menu at the
		/// cursor. A click on empty space or on a node of another kind shows no menu.
		/// </summary>
		private void hatchTree_MouseDown(object sender, MouseEventArgs e)
		{
			try
			{
				if (e.Button != MouseButtons.Right)
				{
					return;
				}
				bool flag = false;
				UltraTreeNode nodeFromPoint = hatchTree.GetNodeFromPoint(e.X, e.Y);
				if (nodeFromPoint == null)
				{
					return;
				}
				nodeFromPoint.Selected = true;
				hatchTree.ActiveNode = nodeFromPoint;
				hatchTree.Refresh();
				CustomHatch customHatch = nodeFromPoint.Tag as CustomHatch;
				CHDirectory cHDirectory = nodeFromPoint.Tag as CHDirectory;
				if (customHatch != null)
				{
					CHDirectory cHDirectory2 = nodeFromPoint.Parent.Tag as CHDirectory;
					if ((cHDirectory2 != null && cHDirectory2.IsEditable) || isAdminMode)
					{
						flag = true;
					}
					else
					{
						flag = false;
					}
					addHatchMenuItem.Enabled = false;
					deleteHatchMenuItem.Enabled = flag;
					editHatchMenuItem.Enabled = flag;
					copyHatchMenuItem.Enabled = true;
					pasteHatchMenuItem.Enabled = false;
					addDirectoryMenuItem.Enabled = false;
					deleteDirectoryMenuItem.Enabled = false;
					renameDirectoryMenuItem.Enabled = false;
				}
				else if (cHDirectory != null)
				{
					bool flag2 = true;
					if (hatchTree.Nodes[0].Nodes[0].Equals(nodeFromPoint))
					{
						flag2 = false;
					}
					if (cHDirectory.IsEditable && !isAdminMode)
					{
						flag = true;
					}
					else if (isAdminMode)
					{
						flag = true;
					}
					else
					{
						flag = false;
					}
					addHatchMenuItem.Enabled = flag;
					deleteHatchMenuItem.Enabled = false;
					editHatchMenuItem.Enabled = false;
					copyHatchMenuItem.Enabled = false;
					if (copiedHatch == null)
					{
						pasteHatchMenuItem.Enabled = false;
					}
					else
					{
						pasteHatchMenuItem.Enabled = flag;
					}
					addDirectoryMenuItem.Enabled = flag;
					if (!flag2)
					{
						deleteDirectoryMenuItem.Enabled = false;
						renameDirectoryMenuItem.Enabled = false;
					}
					else
					{
						deleteDirectoryMenuItem.Enabled = flag;
						renameDirectoryMenuItem.Enabled = flag;
					}
				}
				else
				{
					return;
				}
				// Keeps the buttons in step with the node that the right click just made active.
				UpdateControlStates();
				treeContextMenu.Show(hatchTree, new global::System.Drawing.Point(e.X, e.Y));
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Adds a subdirectory under the active node once the user enters a name. If the name is
		/// taken, a counter is appended: with "Walls" taken, the first try is "Walls - 1", then
		/// "Walls - 2" and so on until GetNodeByKey finds nothing.
		/// </summary>
		private void AddDirectory_Click(object sender, EventArgs e)
		{
			try
			{
				if (hatchTree == null)
				{
					return;
				}
				UltraTreeNode activeNode = hatchTree.ActiveNode;
				if (activeNode == null)
				{
					return;
				}
				string text = string.Empty;
				EditTextDialog editTextDialog = new EditTextDialog(ResourceHelper.GetString(9534));
				editTextDialog.Title = ResourceHelper.GetString(10067);
				editTextDialog.Description = ResourceHelper.GetString(9534);
				if (editTextDialog.ShowDialog(this) == DialogResult.OK)
				{
					text = editTextDialog.CurrentValue;
				}
				else
				{
					return;
				}
				int num = 1;
				string text2 = text;
				while (hatchTree.GetNodeByKey(text2) != null)
				{
					text2 = text + " - " + num.ToString();
					num++;
				}
				UltraTreeNode ultraTreeNode = new UltraTreeNode(text2);
				CHDirectory cHDirectory = new CHDirectory(ultraTreeNode.Text);
				CHDirectory cHDirectory2 = activeNode.Tag as CHDirectory;
				if (cHDirectory2 != null)
				{
					// A new directory takes its parent's IsEditable flag, so it is locked exactly
					// when its parent is.
					cHDirectory.IsEditable = cHDirectory2.IsEditable;
				}
				ultraTreeNode.Tag = cHDirectory;
				int num2 = activeNode.Nodes.Add(ultraTreeNode);
				if (cHDirectory2 != null)
				{
					// The node is added even when the active node's Tag is not a directory, but
					// the model is updated only when it is.
					cHDirectory2.Directories.Add(cHDirectory);
				}
				hatchTree.ActiveNode = ultraTreeNode;
				ultraTreeNode.Selected = true;
				hatchTree.Refresh();
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Renames the active node. While another node already answers to the entered key, it warns
		/// and shows the same dialog again; a cancel there leaves the name unchanged.
		/// </summary>
		private void RenameDirectory_Click(object sender, EventArgs e)
		{
			try
			{
				if (hatchTree == null || hatchTree.ActiveNode == null)
				{
					return;
				}
				EditTextDialog editTextDialog = new EditTextDialog(hatchTree.ActiveNode.Text);
				editTextDialog.Title = ResourceHelper.GetString(9600);
				if (editTextDialog.ShowDialog(this) == DialogResult.OK)
				{
					string text = editTextDialog.CurrentValue;
					string caption = ResourceHelper.GetString(9561);
					string text2 = ResourceHelper.GetString(8787);
					for (UltraTreeNode nodeByKey = hatchTree.GetNodeByKey(text); nodeByKey != null && !nodeByKey.Equals(hatchTree.ActiveNode); nodeByKey = hatchTree.GetNodeByKey(text))
					{
						DialogResult dialogResult = MessageBox.Show(this, text2, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						if (editTextDialog.ShowDialog(this) != DialogResult.OK)
						{
							return;
						}
						text = editTextDialog.CurrentValue;
					}
					hatchTree.ActiveNode.Text = text;
					// The key is set as well as the text so later GetNodeByKey uniqueness checks
					// find the new name.
					hatchTree.ActiveNode.Key = text;
					CHDirectory cHDirectory = hatchTree.ActiveNode.Parent.Tag as CHDirectory;
					if (cHDirectory != null)
					{
						// The renamed directory is found by reference in the parent's Directories
						// list, and its model name is updated there.
						int index = cHDirectory.Directories.IndexOf(hatchTree.ActiveNode.Tag as CHDirectory);
						cHDirectory.Directories[index].Name = editTextDialog.CurrentValue;
					}
				}
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Removes a directory only after a Yes confirmation, and only when both it and its parent
		/// are CHDirectory objects. The root has no parent directory, so it is never removed here.
		/// The model entry is removed first, then the node.
		/// </summary>
		private void DeleteDirectory_Click(object sender, EventArgs e)
		{
			try
			{
				if (hatchTree == null || hatchTree.ActiveNode == null)
				{
					return;
				}
				UltraTreeNode activeNode = hatchTree.ActiveNode;
				CHDirectory cHDirectory = activeNode.Tag as CHDirectory;
				CHDirectory cHDirectory2 = activeNode.Parent.Tag as CHDirectory;
				if (cHDirectory2 != null && cHDirectory != null)
				{
					DialogResult dialogResult = MessageBox.Show(ResourceHelper.GetString(10261) + "\n\"" + cHDirectory.Name + "\"\n" + ResourceHelper.GetString(10296), ResourceHelper.GetString(9503), MessageBoxButtons.YesNo);
					if (dialogResult != DialogResult.Yes)
					{
						return;
					}
					bool flag = cHDirectory2.Directories.Remove(cHDirectory);
				}
				else
				{
					return;
				}
				activeNode.Remove();
				hatchTree.Refresh();
				// Removing the active node changes the selection, so the states are worked out
				// again.
				UpdateControlStates();
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Opens the hatch dialog on a blank hatch and adds the result to the active directory. On
		/// a name clash it warns and shows the same dialog again, which keeps what was entered
		/// until the name is unique or the user cancels.
		/// </summary>
		private void AddHatch_Click(object sender, EventArgs e)
		{
			try
			{
				UltraTreeNode activeNode = hatchTree.ActiveNode;
				if (activeNode == null)
				{
					return;
				}
				CHDirectory cHDirectory = activeNode.Tag as CHDirectory;
				if (cHDirectory == null)
				{
					return;
				}
				CustomHatchDlg customHatchDlg = new CustomHatchDlg(new CustomHatch());
				if (customHatchDlg.ShowDialog(this) != DialogResult.OK)
				{
					return;
				}
				string text = customHatchDlg.CHatch.Name;
				string caption = ResourceHelper.GetString(9741);
				string text2 = ResourceHelper.GetString(8822);
				while (hatchTree.GetNodeByKey(text) != null)
				{
					MessageBox.Show(this, text2, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					if (customHatchDlg.ShowDialog(this) != DialogResult.OK)
					{
						return;
					}
					text = customHatchDlg.CHatch.Name;
				}
				UltraTreeNode ultraTreeNode = new UltraTreeNode(customHatchDlg.CHatch.Name);
				ultraTreeNode.Tag = customHatchDlg.CHatch;
				// The preview is drawn before the node is added, so it already has its image when
				// shown.
				CreatePreviewTreeBitmap(ultraTreeNode, customHatchDlg.CHatch);
				activeNode.Nodes.Add(ultraTreeNode);
				cHDirectory.Hatches.CHatchList.Add(customHatchDlg.CHatch);
				hatchTree.ActiveNode = ultraTreeNode;
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		private void EditHatch_Click(object sender, EventArgs e)
		{
			try
			{
				EditSelectedHatch();
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Deletes the active hatch after a Yes confirmation, first from the parent directory's
		/// CHatchList and then from the tree.
		/// </summary>
		private void DeleteHatch_Click(object sender, EventArgs e)
		{
			try
			{
				if (hatchTree == null || hatchTree.ActiveNode == null)
				{
					return;
				}
				UltraTreeNode activeNode = hatchTree.ActiveNode;
				CHDirectory cHDirectory = activeNode.Parent.Tag as CHDirectory;
				CustomHatch customHatch = activeNode.Tag as CustomHatch;
				if (customHatch != null && cHDirectory != null)
				{
					DialogResult dialogResult = MessageBox.Show(ResourceHelper.GetString(10183) + "\n\"" + customHatch.Name + "\"\n" + ResourceHelper.GetString(10296), ResourceHelper.GetString(9101), MessageBoxButtons.YesNo);
					if (dialogResult != DialogResult.Yes)
					{
						return;
					}
					bool flag = cHDirectory.Hatches.CHatchList.Remove(customHatch);
				}
				else
				{
					return;
				}
				activeNode.Remove();
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Stores a clone, so later edits to the source hatch do not change what will be pasted.
		/// The selection then moves to the parent directory, where paste becomes available at once.
		/// </summary>
		private void CopyHatch_Click(object sender, EventArgs e)
		{
			try
			{
				if (hatchTree == null || hatchTree.ActiveNode == null)
				{
					return;
				}
				UltraTreeNode activeNode = hatchTree.ActiveNode;
				CustomHatch customHatch = activeNode.Tag as CustomHatch;
				if (customHatch == null)
				{
					return;
				}
				copiedHatch = customHatch.Clone() as CustomHatch;
				hatchTree.ActiveNode = activeNode.Parent;
				hatchTree.ActiveNode.Selected = true;
				UpdateControlStates();
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Pastes into the active node a new hatch built from copiedHatch, so each paste is a
		/// separate object with its own name.
		/// </summary>
		private void PasteHatch_Click(object sender, EventArgs e)
		{
			try
			{
				if (copiedHatch == null)
				{
					return;
				}
				if (hatchTree == null || hatchTree.ActiveNode == null)
				{
					return;
				}
				UltraTreeNode activeNode = hatchTree.ActiveNode;
				// The name is made from two resource strings and the copied name. On a clash a
				// counter goes between them: with "X" copied, the tries are prefix-1-…-X, then
				// prefix-2-…-X. After 10000 tries the last candidate is used even if it is taken.
				string text = ResourceHelper.GetString(8936) + "-" + ResourceHelper.GetString(9676) + "-" + copiedHatch.Name;
				int num = 1;
				while (hatchTree.GetNodeByKey(text) != null)
				{
					text = ResourceHelper.GetString(8936) + " - " + num + " - " + ResourceHelper.GetString(9676) + "-" + copiedHatch.Name;
					num++;
					if (num > 10000)
					{
						break;
					}
				}
				CustomHatch customHatch = new CustomHatch(copiedHatch);
				customHatch.Name = text;
				UltraTreeNode ultraTreeNode = new UltraTreeNode(customHatch.Name);
				ultraTreeNode.Tag = customHatch;
				CreatePreviewTreeBitmap(ultraTreeNode, customHatch);
				int num2 = activeNode.Nodes.Add(ultraTreeNode);
				CHDirectory cHDirectory = activeNode.Tag as CHDirectory;
				// As with directories, the node is always added but the model is updated only when
				// the target is a CHDirectory.
				if (cHDirectory != null)
				{
					cHDirectory.Hatches.CHatchList.Add(customHatch);
				}
				UpdateControlStates();
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		private void WriteDatabase_Click(object sender, EventArgs e)
		{
			try
			{
				// Writes the in-memory database to the user file at once, apart from the save on
				// an OK close.
				DrawUtil.CHatchDatabase.WriteDatabase(CustomHatchFile.user);
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		private void ReadDatabase_Click(object sender, EventArgs e)
		{
			try
			{
				// Reloading replaces the data the tree points to, so the tree is rebuilt and the
				// states are worked out again.
				DrawUtil.CHatchDatabase.ReadDatabase(CustomHatchFile.user);
				LoadTree();
				UpdateControlStates();
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// The database is written only when the dialog closes with OK; any other result leaves the
		/// changes unsaved. This uses the parameterless overload, unlike the write button.
		/// </summary>
		protected override void OnFinishingDialog(object sender, CyFinishDialogEventArgs e)
		{
			try
			{
				if (e.Result != DialogResult.OK)
				{
					return;
				}
				DrawUtil.CHatchDatabase.WriteDatabase();
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Gives the node a fresh 60x40 preview. The new bitmap is assigned before the old one is
		/// disposed, so the node never shows a disposed image; the hatch is then drawn into it in
		/// place. Static, so it logs with no sender.
		/// </summary>
		public static void CreatePreviewTreeBitmap(UltraTreeNode node, CustomHatch hatch)
		{
			try
			{
				global::System.Drawing.Image oldImage = node.Override.NodeAppearance.Image as global::System.Drawing.Image;
				global::System.Drawing.Bitmap bitmap = new global::System.Drawing.Bitmap(60, 40);
				node.Override.NodeAppearance.Image = bitmap;
				if (oldImage != null)
				{
					oldImage.Dispose();
				}
				hatch.DrawCustomHatch(bitmap, null);
			}
			catch (Exception value)
			{
				Logging.Log(null, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Walks the tree depth-first, clearing each image reference before disposing it so no node
		/// is left pointing at a disposed image.
		/// </summary>
		private static void DisposeNodeImages(global::System.Collections.IEnumerable nodes)
		{
			foreach (UltraTreeNode node in nodes)
			{
				DisposeNodeImages(node.Nodes);
				global::System.Drawing.Image image = node.Override.NodeAppearance.Image as global::System.Drawing.Image;
				if (image != null)
				{
					node.Override.NodeAppearance.Image = null;
					image.Dispose();
				}
			}
		}

		public static bool IsAdmin => isAdminMode;

		/// <summary>
		/// KeyPreview is on, so Ctrl+Alt+A reaches the form even while the tree has focus.
		/// </summary>
		private void CustomHatchManagerDlg_KeyDown(object sender, KeyEventArgs e)
		{
			try
			{
				if (e.KeyCode == Keys.A && e.Alt && e.Control)
				{
					LoginAsAdmin();
				}
			}
			catch (Exception value)
			{
				Logging.Log(this, value.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// A failed login warns and opens the dialog again, repeating until success or cancel. The
		/// states are refreshed after each attempt so admin rights take effect at once.
		/// </summary>
		private void LoginAsAdmin()
		{
			LogAdminDlg logAdminDlg = new LogAdminDlg();
			if (logAdminDlg.ShowDialog(this) == DialogResult.OK)
			{
				if (!logAdminDlg.IsAdmin)
				{
					MessageBox.Show(this, ResourceHelper.GetString(9960), ResourceHelper.GetString(54527), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					LoginAsAdmin();
				}
				else
				{
					isAdminMode = logAdminDlg.IsAdmin;
				}
			}
			UpdateControlStates();
		}

		/// <summary>
		/// Disposes the designer container, which owns the context menu.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the layout and wires events. Each button and its matching context-menu item call
		/// the same handler, and KeyPreview is turned on for the admin key combination.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.hatchTree = new Infragistics.Win.UltraWinTree.UltraTree();
			this.directoryGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
			this.addDirectoryButton = new Infragistics.Win.Misc.UltraButton();
			this.renameDirectoryButton = new Infragistics.Win.Misc.UltraButton();
			this.deleteDirectoryButton = new Infragistics.Win.Misc.UltraButton();
			this.hatchGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
			this.pasteHatchButton = new Infragistics.Win.Misc.UltraButton();
			this.copyHatchButton = new Infragistics.Win.Misc.UltraButton();
			this.addHatchButton = new Infragistics.Win.Misc.UltraButton();
			this.editHatchButton = new Infragistics.Win.Misc.UltraButton();
			this.deleteHatchButton = new Infragistics.Win.Misc.UltraButton();
			this.treeContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.addDirectoryMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.renameDirectoryMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.deleteDirectoryMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.menuSeparator = new System.Windows.Forms.ToolStripSeparator();
			this.addHatchMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.editHatchMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.deleteHatchMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.copyHatchMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.pasteHatchMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.databaseGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
			this.writeDatabaseButton = new Infragistics.Win.Misc.UltraButton();
			this.readDatabaseButton = new Infragistics.Win.Misc.UltraButton();
			((System.ComponentModel.ISupportInitialize)(this.hatchTree)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.directoryGroupBox)).BeginInit();
			this.directoryGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.hatchGroupBox)).BeginInit();
			this.hatchGroupBox.SuspendLayout();
			this.treeContextMenu.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.databaseGroupBox)).BeginInit();
			this.databaseGroupBox.SuspendLayout();
			base.SuspendLayout();
			this.hatchTree.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Right;
			this.hatchTree.Location = new System.Drawing.Point(135, 1);
			this.hatchTree.Name = "hatchTree";
			this.hatchTree.Size = new System.Drawing.Size(558, 564);
			this.hatchTree.TabIndex = 1;
			this.hatchTree.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(hatchTree_AfterSelect);
			this.hatchTree.MouseDown += new System.Windows.Forms.MouseEventHandler(hatchTree_MouseDown);
			this.hatchTree.DoubleClick += new System.EventHandler(hatchTree_DoubleClick);
			this.directoryGroupBox.Controls.Add(this.addDirectoryButton);
			this.directoryGroupBox.Controls.Add(this.renameDirectoryButton);
			this.directoryGroupBox.Controls.Add(this.deleteDirectoryButton);
			this.directoryGroupBox.Location = new System.Drawing.Point(2, 2);
			this.directoryGroupBox.Name = "directoryGroupBox";
			this.directoryGroupBox.Size = new System.Drawing.Size(127, 118);
			this.directoryGroupBox.TabIndex = 11;
			this.directoryGroupBox.Text = "CHatchManagerDlg_CHatch";
			this.addDirectoryButton.AcceptsFocus = false;
			this.addDirectoryButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.addDirectoryButton.Location = new System.Drawing.Point(6, 18);
			this.addDirectoryButton.Name = "addDirectoryButton";
			this.addDirectoryButton.Size = new System.Drawing.Size(105, 25);
			this.addDirectoryButton.TabIndex = 1;
			this.addDirectoryButton.Text = "GenericText_Edit";
			this.addDirectoryButton.Click += new System.EventHandler(AddDirectory_Click);
			this.renameDirectoryButton.AcceptsFocus = false;
			this.renameDirectoryButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.renameDirectoryButton.Location = new System.Drawing.Point(6, 49);
			this.renameDirectoryButton.Name = "renameDirectoryButton";
			this.renameDirectoryButton.Size = new System.Drawing.Size(105, 25);
			this.renameDirectoryButton.TabIndex = 3;
			this.renameDirectoryButton.Text = "GenericText_Rename";
			this.renameDirectoryButton.Click += new System.EventHandler(RenameDirectory_Click);
			this.deleteDirectoryButton.AcceptsFocus = false;
			this.deleteDirectoryButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.deleteDirectoryButton.Location = new System.Drawing.Point(6, 80);
			this.deleteDirectoryButton.Name = "deleteDirectoryButton";
			this.deleteDirectoryButton.Size = new System.Drawing.Size(105, 25);
			this.deleteDirectoryButton.TabIndex = 4;
			this.deleteDirectoryButton.Text = "GenericText_Delete";
			this.deleteDirectoryButton.Click += new System.EventHandler(DeleteDirectory_Click);
			this.hatchGroupBox.Controls.Add(this.pasteHatchButton);
			this.hatchGroupBox.Controls.Add(this.copyHatchButton);
			this.hatchGroupBox.Controls.Add(this.addHatchButton);
			this.hatchGroupBox.Controls.Add(this.editHatchButton);
			this.hatchGroupBox.Controls.Add(this.deleteHatchButton);
			this.hatchGroupBox.Location = new System.Drawing.Point(2, 126);
			this.hatchGroupBox.Name = "hatchGroupBox";
			this.hatchGroupBox.Size = new System.Drawing.Size(127, 181);
			this.hatchGroupBox.TabIndex = 12;
			this.hatchGroupBox.Text = "CHatchManagerDlg_Tools";
			this.pasteHatchButton.AcceptsFocus = false;
			this.pasteHatchButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.pasteHatchButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.pasteHatchButton.Location = new System.Drawing.Point(6, 142);
			this.pasteHatchButton.Name = "pasteHatchButton";
			this.pasteHatchButton.Size = new System.Drawing.Size(105, 25);
			this.pasteHatchButton.TabIndex = 9;
			this.pasteHatchButton.Text = "CHatchManagerDlg_BtnPasteCHatch";
			this.pasteHatchButton.Click += new System.EventHandler(PasteHatch_Click);
			this.copyHatchButton.AcceptsFocus = false;
			this.copyHatchButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.copyHatchButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.copyHatchButton.Location = new System.Drawing.Point(6, 111);
			this.copyHatchButton.Name = "copyHatchButton";
			this.copyHatchButton.Size = new System.Drawing.Size(105, 25);
			this.copyHatchButton.TabIndex = 8;
			this.copyHatchButton.Text = "CHatchManagerDlg_BtnCopyCHatch";
			this.copyHatchButton.Click += new System.EventHandler(CopyHatch_Click);
			this.addHatchButton.AcceptsFocus = false;
			this.addHatchButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.addHatchButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.addHatchButton.Location = new System.Drawing.Point(6, 18);
			this.addHatchButton.Name = "addHatchButton";
			this.addHatchButton.Size = new System.Drawing.Size(105, 25);
			this.addHatchButton.TabIndex = 5;
			this.addHatchButton.Text = "GenericText_Edit";
			this.addHatchButton.Click += new System.EventHandler(AddHatch_Click);
			this.editHatchButton.AcceptsFocus = false;
			this.editHatchButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.editHatchButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.editHatchButton.Location = new System.Drawing.Point(6, 49);
			this.editHatchButton.Name = "editHatchButton";
			this.editHatchButton.Size = new System.Drawing.Size(105, 25);
			this.editHatchButton.TabIndex = 6;
			this.editHatchButton.Text = "GenericText_Rename";
			this.editHatchButton.Click += new System.EventHandler(EditHatch_Click);
			this.deleteHatchButton.AcceptsFocus = false;
			this.deleteHatchButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.deleteHatchButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.deleteHatchButton.Location = new System.Drawing.Point(6, 80);
			this.deleteHatchButton.Name = "deleteHatchButton";
			this.deleteHatchButton.Size = new System.Drawing.Size(105, 25);
			this.deleteHatchButton.TabIndex = 7;
			this.deleteHatchButton.Text = "GenericText_Delete";
			this.deleteHatchButton.Click += new System.EventHandler(DeleteHatch_Click);
			this.treeContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.addDirectoryMenuItem, this.renameDirectoryMenuItem, this.deleteDirectoryMenuItem, this.menuSeparator, this.addHatchMenuItem, this.editHatchMenuItem, this.deleteHatchMenuItem, this.copyHatchMenuItem, this.pasteHatchMenuItem });
			this.treeContextMenu.Name = "CH_ContextMenu";
			this.treeContextMenu.Size = new System.Drawing.Size(186, 186);
			this.addDirectoryMenuItem.Name = "addDirectoryMenuItem";
			this.addDirectoryMenuItem.Size = new System.Drawing.Size(185, 22);
			this.addDirectoryMenuItem.Text = "CHatchManagerDlg_ContextEdit";
			this.addDirectoryMenuItem.Click += new System.EventHandler(AddDirectory_Click);
			this.renameDirectoryMenuItem.Name = "renameDirectoryMenuItem";
			this.renameDirectoryMenuItem.Size = new System.Drawing.Size(185, 22);
			this.renameDirectoryMenuItem.Text = "CHatchManagerDlg_ContextRename";
			this.renameDirectoryMenuItem.Click += new System.EventHandler(RenameDirectory_Click);
			this.deleteDirectoryMenuItem.Name = "deleteDirectoryMenuItem";
			this.deleteDirectoryMenuItem.Size = new System.Drawing.Size(185, 22);
			this.deleteDirectoryMenuItem.Text = "CHatchManagerDlg_ContextDelete";
			this.deleteDirectoryMenuItem.Click += new System.EventHandler(DeleteDirectory_Click);
			this.menuSeparator.Name = "menuSeparator";
			this.menuSeparator.Size = new System.Drawing.Size(182, 6);
			this.addHatchMenuItem.Name = "addHatchMenuItem";
			this.addHatchMenuItem.Size = new System.Drawing.Size(185, 22);
			this.addHatchMenuItem.Text = "CHatchManagerDlg_ContextAdd";
			this.addHatchMenuItem.Click += new System.EventHandler(AddHatch_Click);
			this.editHatchMenuItem.Name = "editHatchMenuItem";
			this.editHatchMenuItem.Size = new System.Drawing.Size(185, 22);
			this.editHatchMenuItem.Text = "CHatchManagerDlg_ContextCopy";
			this.editHatchMenuItem.Click += new System.EventHandler(EditHatch_Click);
			this.deleteHatchMenuItem.Name = "deleteHatchMenuItem";
			this.deleteHatchMenuItem.Size = new System.Drawing.Size(185, 22);
			this.deleteHatchMenuItem.Text = "CHatchManagerDlg_ContextPaste";
			this.deleteHatchMenuItem.Click += new System.EventHandler(DeleteHatch_Click);
			this.copyHatchMenuItem.Name = "copyHatchMenuItem";
			this.copyHatchMenuItem.Size = new System.Drawing.Size(185, 22);
			this.copyHatchMenuItem.Text = "CHatchManagerDlg_ContextPasteAsCopy";
			this.copyHatchMenuItem.Click += new System.EventHandler(CopyHatch_Click);
			this.pasteHatchMenuItem.Name = "pasteHatchMenuItem";
			this.pasteHatchMenuItem.Size = new System.Drawing.Size(185, 22);
			this.pasteHatchMenuItem.Text = "CHatchManagerDlg_ContextDontPasteAsCopy";
			this.pasteHatchMenuItem.Click += new System.EventHandler(PasteHatch_Click);
			this.databaseGroupBox.Controls.Add(this.writeDatabaseButton);
			this.databaseGroupBox.Controls.Add(this.readDatabaseButton);
			this.databaseGroupBox.Location = new System.Drawing.Point(2, 313);
			this.databaseGroupBox.Name = "databaseGroupBox";
			this.databaseGroupBox.Size = new System.Drawing.Size(127, 94);
			this.databaseGroupBox.TabIndex = 14;
			this.databaseGroupBox.Text = "CHatchManagerDlg_Database";
			this.writeDatabaseButton.AcceptsFocus = false;
			this.writeDatabaseButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.writeDatabaseButton.Location = new System.Drawing.Point(6, 30);
			this.writeDatabaseButton.Name = "writeDatabaseButton";
			this.writeDatabaseButton.Size = new System.Drawing.Size(105, 25);
			this.writeDatabaseButton.TabIndex = 0;
			this.writeDatabaseButton.Text = "CHatchManagerDlg_Write";
			this.writeDatabaseButton.Click += new System.EventHandler(WriteDatabase_Click);
			this.readDatabaseButton.AcceptsFocus = false;
			this.readDatabaseButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.readDatabaseButton.Location = new System.Drawing.Point(6, 61);
			this.readDatabaseButton.Name = "readDatabaseButton";
			this.readDatabaseButton.Size = new System.Drawing.Size(105, 25);
			this.readDatabaseButton.TabIndex = 1;
			this.readDatabaseButton.Text = "CHatchManagerDlg_Read";
			this.readDatabaseButton.Click += new System.EventHandler(ReadDatabase_Click);
			base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			base.ClientSize = new System.Drawing.Size(733, 577);
			base.Controls.Add(this.databaseGroupBox);
			base.Controls.Add(this.hatchGroupBox);
			base.Controls.Add(this.directoryGroupBox);
			base.Controls.Add(this.hatchTree);
			this.KeyPreview = true;
			this.MinimizeBox = true;
			base.Name = "CustomHatchManagerDlg";
			this.Text = "CHatchManagerDlg_Title";
			base.KeyDown += new System.Windows.Forms.KeyEventHandler(CustomHatchManagerDlg_KeyDown);
			base.Controls.SetChildIndex(this.hatchTree, 0);
			base.Controls.SetChildIndex(this.directoryGroupBox, 0);
			base.Controls.SetChildIndex(this.hatchGroupBox, 0);
			base.Controls.SetChildIndex(this.databaseGroupBox, 0);
			((System.ComponentModel.ISupportInitialize)(this.hatchTree)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.directoryGroupBox)).EndInit();
			this.directoryGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.hatchGroupBox)).EndInit();
			this.hatchGroupBox.ResumeLayout(false);
			this.treeContextMenu.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.databaseGroupBox)).EndInit();
			this.databaseGroupBox.ResumeLayout(false);
			base.ResumeLayout(false);
		}
	}
}
