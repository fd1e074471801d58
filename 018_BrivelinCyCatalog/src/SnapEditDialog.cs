/*
 * Shows a 3D object in a preview control and lets the user list, add, edit and delete its snap
 * points, then saves the object back to its path when the dialog closes with OK. The preview
 * control holds the actual snap points, and UpdateDialogData(false) copies them into snapPoints
 * and rebuilds the list box, so list index, snapPoints index and preview snap point index all
 * match. Each handler that changes points calls the preview first and then UpdateDialogData(false)
 * to reload. A context menu on the options button toggles the SnapOnPoints and SnapOnEdges flags
 * of the preview.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.Preview;
using Brivelin.CyCore.Settings;
using Brivelin.MeltaBex.Public;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCatalog
{
	public class SnapEditDialog : CyDialog
	{
		public SnapEditDialog()
			: this(string.Empty) { }

		string path;
		/// <summary>
		/// Keeps the object path for loading in OnInitDialog and for saving in OnFinishingDialog;
		/// the parameterless constructor passes an empty path.
		/// </summary>
		public SnapEditDialog(string path)
			: base(DialogCreateFlags.None | DialogCreateFlags.HelpButton) {
			InitializeComponent();
			this.path = path;
			snapPoints = new Vector3List();
			ToolTips.SetToolTip(newSnapPointButton, ResourceHelper.GetString("tipSnapEditNew"));
			ToolTips.SetToolTip(newSnapEdgeButton, ResourceHelper.GetString("tipSnapEditNewSnap"));
			ToolTips.SetToolTip(editSnapPointButton, ResourceHelper.GetString("tipSnapEditEdit"));
			ToolTips.SetToolTip(deleteSnapPointButton, ResourceHelper.GetString("tipSnapEditDelete"));
			ToolTips.SetToolTip(options, ResourceHelper.GetString("tipSnapOptions"));
			ToolTips.SetToolTip(infoButton, ResourceHelper.GetString("tipVisuSettings"));

			// The points item is added first and the edges item second, and OnInitDialog and both
			// menu handlers rely on those positions as MenuItems[0] and [1].
			options.ContextMenu = new ContextMenu();
			options.ContextMenu.MenuItems.Add(ResourceHelper.GetString("strSnapPoints"), new System.EventHandler(OnMenuSnapPoints));
			MenuItem mi = options.ContextMenu.MenuItems.Add(ResourceHelper.GetString("strSnapEdge"), new System.EventHandler(OnMenuSnapEdge));

			settings = new VisuSettings(preview);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
				components.Dispose();
			base.Dispose(disposing);
		}
		
		#region CyDialog overrides
		/// <summary>
		/// Runs after InitializeComponent, so these snap settings replace the designer values, e.g.
		/// SnapPointsVisible goes from false to true.
		/// </summary>
		protected override void OnInitDialog(object sender, CyInitDialogEventArgs e)
		{
			//Fix the object
			preview.SnapEnabled = true;
			//Show Snappoints
			preview.SnapPointsVisible = true;
			//Set snappoints radius
			preview.SnapPointRadius = 10;
			preview.SnapPointColor = Color.Blue;
			preview.SnapPointHighlightColor = Color.Red;

			preview.CurrentObject = preview.AddObject(this.path);
			preview.ShowAll();
			
			// Sets the menu check marks from the flags the preview currently has, so the menu
			// starts in step with the preview.
			if ((preview.SnapsOn & Brivelin.MeltaBex.Public.SnapFlags.SnapOnPoints) == Brivelin.MeltaBex.Public.SnapFlags.SnapOnPoints)
				options.ContextMenu.MenuItems[0].Checked = true;
			else
				options.ContextMenu.MenuItems[0].Checked = false;

			if ((preview.SnapsOn & Brivelin.MeltaBex.Public.SnapFlags.SnapOnEdges) == Brivelin.MeltaBex.Public.SnapFlags.SnapOnEdges)
				options.ContextMenu.MenuItems[1].Checked = true;
			else
				options.ContextMenu.MenuItems[1].Checked = false;
			
			if (preview.CurrentObject != null)
			{
				Vector3 ext = preview.CurrentObject.GetWorldExtends();
				extendsZ.Value = ext.x;
				extendsY.Value = ext.z;
				extendsX.Value = ext.y;
			}
			
			filePath.Text = this.path;
			ToolTips.SetToolTip(filePath, filePath.Text);
			UpdateDialogDataResult result = UpdateDialogData(false);
		}

		protected override void OnFinishingDialog(object sender, CyFinishDialogEventArgs e)
		{
			// Any result other than OK closes without saving; on OK a failed save is logged and
			// closing is cancelled, leaving the dialog open.
			if (e.Result != DialogResult.OK) return;

			bool hr = preview.SaveObject(preview.CurrentObject, this.path);
			if (!hr)
			{
				CyUtil.Logging.Log(this, "OnFinishingDialog", this.path, CyUtil.LoggingType.Error);
				e.Cancel = true;
			}
		}
		#endregion
	
		#region Button Handler
		private void OnNewSnapPointClicked(object sender, System.EventArgs e)
		{
			Vector3 v = new Vector3();
			// The dialog receives v, and after OK the point added to the preview is whatever v
			// then holds.
			EditPointDialog dlg = new EditPointDialog(v);
			dlg.Title = ResourceHelper.GetString("strNewSnapPointTitle");
			if (DialogResult.OK == dlg.ShowDialog(this))
			{
				preview.AddSnapPoint(v);
				UpdateDialogData(false);
			}
		}

		private void OnNewSnapEdgeClicked(object sender, System.EventArgs e)
		{
			preview.SnapEditing = true;
		}
		
		private void OnEditSnapPointClicked(object sender, System.EventArgs e)
		{
			// Both edit and delete index by SelectedIndex, which is -1 with no selection, so they
			// return early instead.
			if (pointList.SelectedItems.Count == 0) return;

			EditPointDialog dlg = new EditPointDialog(snapPoints[pointList.SelectedIndex]);
			dlg.Title = ResourceHelper.GetString("strEditSnapPointTitle");
			if (DialogResult.OK != dlg.ShowDialog(this)) return;

			preview.UpdateSnapPoint(pointList.SelectedIndex, snapPoints[pointList.SelectedIndex]);
			UpdateDialogData(false);
		}

		private void OnDeleteSnapPointClicked(object sender, System.EventArgs e)
		{
			if (pointList.SelectedItems.Count == 0) return;

			preview.DeleteSnapPoint(pointList.SelectedIndex);
			UpdateDialogData(false);
		}

		private void OnSnapOptionsClicked(object sender, System.EventArgs e)
		{
			options.ContextMenu.Show(options, new System.Drawing.Point(0, options.Height));
		}

		private void OnInfoClicked(object sender, System.EventArgs e)
		{
			CyListDialog dlg = new CyListDialog(DialogCreateFlags.None);
			if (System.Windows.Forms.DialogResult.OK == dlg.ShowDialog(this, settings))
				settings.ApplyToPreview(preview);
		}

		private void OnMenuSnapPoints(object sender, System.EventArgs e)
		{
			// Subtracting the flag clears it only because this branch has just checked that the
			// bit is set.
			if ((preview.SnapsOn & Brivelin.MeltaBex.Public.SnapFlags.SnapOnPoints) == Brivelin.MeltaBex.Public.SnapFlags.SnapOnPoints)
			{
				preview.SnapsOn -= Brivelin.MeltaBex.Public.SnapFlags.SnapOnPoints;
				options.ContextMenu.MenuItems[0].Checked = false;
			}
			else
			{
				preview.SnapsOn |= Brivelin.MeltaBex.Public.SnapFlags.SnapOnPoints;
				options.ContextMenu.MenuItems[0].Checked = true;
			}
		}

		private void OnMenuSnapEdge(object sender, System.EventArgs e)
		{
			if ((preview.SnapsOn & Brivelin.MeltaBex.Public.SnapFlags.SnapOnEdges) == Brivelin.MeltaBex.Public.SnapFlags.SnapOnEdges)
			{
				preview.SnapsOn -= Brivelin.MeltaBex.Public.SnapFlags.SnapOnEdges;
				options.ContextMenu.MenuItems[1].Checked = false;
			}
			else
			{
				preview.SnapsOn |= Brivelin.MeltaBex.Public.SnapFlags.SnapOnEdges;
				options.ContextMenu.MenuItems[1].Checked = true;
			}
		}
		#endregion

		#region Events
		private void OnSnapPointAdded(object sender, ISnapPointAddedEventArgs e)
		{
			// Ends the edge picking mode turned on by OnNewSnapEdgeClicked once the preview
			// reports the new point, then reloads the list.
			if (preview.SnapEditing)	preview.SnapEditing = false;
			UpdateDialogDataResult result = UpdateDialogData(false);
		}

		private void OnListBoxMouseUp(object sender, MouseEventArgs e)
		{
			// Clearing the selection raises SelectedIndexChanged, which removes the highlight and
			// disables the edit and delete buttons.
			if (e.Button == MouseButtons.Right)
				pointList.ClearSelected();
		}

		private void OnListSelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Passes -1 when nothing is selected, the same value UpdateSnapPointList uses after
			// emptying the list.
			preview.HighlightSnapPoint(pointList.SelectedIndex);
			EnableEditButtons();
		}
		#endregion

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Returns 0 while a refresh is already running, so the work below is never re-entered.
			if (updatingDialogData) return 0;
			updatingDialogData = true;
			UpdateDialogDataResult result;
			// With true there is nothing to validate, so it only reports DataValidated; with false
			// it reloads every snap point from the preview in index order.
			if (updateDialogData)	result = UpdateDialogDataResult.DataValidated;
			else
			{
				snapPoints.Clear();
				for (int i = 0; i < preview.SnapPointCount; i++)
				{
					Vector3 v = new Vector3();
					preview.GetSnapPoint(i, v);
					int index = snapPoints.Add(v);
				}
				
				UpdateSnapPointList();
				result = UpdateDialogDataResult.DialogUpdated;
			}

			EnableEditButtons();
			updatingDialogData = false;
			return result;
		}

		private void UpdateSnapPointList()
		{
			// Adds items in snapPoints order so each list position names the preview point with
			// the same index; for a point (1, 2, 3) the item reads "X = 1, Y = 2, Z = 3".
			pointList.Items.Clear();
			foreach (Vector3 v in snapPoints)
			{
				int index = pointList.Items.Add(string.Format("X = {0}, Y = {1}, Z = {2}", v.x, v.y, v.z));
			}
			preview.HighlightSnapPoint(-1);
		}

		/// <summary>
		/// Edit and delete are enabled only while a list item is selected.
		/// </summary>
		private void EnableEditButtons()
		{
			if (pointList.SelectedItems.Count == 0)
			{
				editSnapPointButton.Enabled = false;
				deleteSnapPointButton.Enabled = false;
			}
			else
			{
				editSnapPointButton.Enabled = true;
				deleteSnapPointButton.Enabled = true;
			}

		}

		/// <summary>
		/// Creates and lays out the controls and connects each button, list and preview event to
		/// its handler.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SnapEditDialog));
			this.snapGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
			this.pointList = new System.Windows.Forms.ListBox();
			this.panelBox = new System.Windows.Forms.Panel();
			this.preview = new Brivelin.Preview.BrivelinPreview();
			this.newSnapPointButton = new System.Windows.Forms.Button();
			this.newSnapEdgeButton = new System.Windows.Forms.Button();
			this.editSnapPointButton = new System.Windows.Forms.Button();
			this.deleteSnapPointButton = new System.Windows.Forms.Button();
			this.options = new System.Windows.Forms.Button();
			this.extendsGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
			this.extendsX = new Brivelin.CyGUI.Controls.NumericEditor();
			this.extendsY = new Brivelin.CyGUI.Controls.NumericEditor();
			this.extendsZ = new Brivelin.CyGUI.Controls.NumericEditor();
			this.filePath = new Brivelin.CyGUI.Controls.PathLabel();
			this.fileName = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.infoButton = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.snapGroupBox)).BeginInit();
			this.snapGroupBox.SuspendLayout();
			this.panelBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.extendsGroupBox)).BeginInit();
			this.extendsGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.extendsX)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.extendsY)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.extendsZ)).BeginInit();
			this.SuspendLayout();
			// 
			// snapGroupBox
			// 
			resources.ApplyResources(this.snapGroupBox, "snapGroupBox");
			this.snapGroupBox.Controls.Add(this.pointList);
			this.snapGroupBox.Name = "snapGroupBox";
			// 
			// pointList
			// 
			resources.ApplyResources(this.pointList, "pointList");
			this.pointList.Name = "pointList";
			this.pointList.SelectedIndexChanged += new System.EventHandler(this.OnListSelectedIndexChanged);
			this.pointList.MouseUp += new System.Windows.Forms.MouseEventHandler(this.OnListBoxMouseUp);
			// 
			// panelBox
			// 
			resources.ApplyResources(this.panelBox, "panelBox");
			this.panelBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.panelBox.Controls.Add(this.preview);
			this.panelBox.Name = "panelBox";
			// 
			// preview
			// 
			this.preview.AllowDrop = true;
			this.preview.BackgroundBottomColor = System.Drawing.Color.FromArgb(((int)(((byte)(127)))), ((int)(((byte)(255)))), ((int)(((byte)(127)))), 0);
			this.preview.BackgroundColor = System.Drawing.Color.FromArgb(((int)(((byte)(236)))), ((int)(((byte)(233)))), ((int)(((byte)(216)))), 255);
			this.preview.BackgroundHighColor = System.Drawing.Color.FromArgb(((int)(((byte)(127)))), ((int)(((byte)(127)))), ((int)(((byte)(255)))), 0);
			this.preview.BackgroundLowColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(102)))), ((int)(((byte)(0)))), 0);
			this.preview.BackgroundMode = Brivelin.MeltaBex.Public.BackgroundMode.SingleColor;
			this.preview.BackgroundTopColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(102)))), ((int)(((byte)(0)))));
			this.preview.BackpicURL = "";
			this.preview.CurrentObject = null;
			this.preview.DisplayMode = Brivelin.MeltaBex.Public.DisplayMode.FullFeatured;
			resources.ApplyResources(this.preview, "preview");
			this.preview.DrawSnapGhost = true;
			this.preview.FixedLineColor = System.Drawing.Color.Black;
			this.preview.FixedLines = false;
			this.preview.InternalLightsOn = true;
			this.preview.MeasurementFactor = 1;
			this.preview.MeasurementLabel = "";
			this.preview.MeasurementsVisible = true;
			this.preview.MenuEnabled = true;
			this.preview.Name = "preview";
			this.preview.ObjectBasePath = "";
			this.preview.ObjectsLightsOn = false;
			this.preview.ObjectURL = "";
			this.preview.Ortho = false;
			this.preview.PhiPsiLocked = false;
			this.preview.PickRadius = 7.5F;
			this.preview.RayAntialias = Brivelin.Preview.AntialiasMode.Light;
			this.preview.ShowFaceNormals = false;
			this.preview.ShowVertexNormals = false;
			this.preview.SnapEditing = false;
			this.preview.SnapEnabled = true;
			this.preview.SnapPointColor = System.Drawing.Color.FromArgb(((int)(((byte)(127)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
			this.preview.SnapPointHighlightColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
			this.preview.SnapPointRadius = ((byte)(16));
			this.preview.SnapPointsVisible = false;
			this.preview.SnapPointTransparency = 0.25F;
			this.preview.SnapRadius = 0.3;
			this.preview.SnapsOn = ((Brivelin.MeltaBex.Public.SnapFlags)(((Brivelin.MeltaBex.Public.SnapFlags.SnapOnPoints | Brivelin.MeltaBex.Public.SnapFlags.SnapOnEdges) 
            | Brivelin.MeltaBex.Public.SnapFlags.SnapOnFaces | Brivelin.MeltaBex.Public.SnapFlags.SnapOnAll)));
			this.preview.TextureBasePath = "";
			this.preview.UIEnabled = true;
			this.preview.Zoom = 100;
			this.preview.SnapPointAdded += new Brivelin.Preview.SnapPointAddedEventFunc(this.OnSnapPointAdded);
			// 
			// newSnapPointButton
			// 
			resources.ApplyResources(this.newSnapPointButton, "newSnapPointButton");
			this.newSnapPointButton.Name = "newSnapPointButton";
			this.newSnapPointButton.Click += new System.EventHandler(this.OnNewSnapPointClicked);
			// 
			// newSnapEdgeButton
			// 
			resources.ApplyResources(this.newSnapEdgeButton, "newSnapEdgeButton");
			this.newSnapEdgeButton.Name = "newSnapEdgeButton";
			this.newSnapEdgeButton.Click += new System.EventHandler(this.OnNewSnapEdgeClicked);
			// 
			// editSnapPointButton
			// 
			resources.ApplyResources(this.editSnapPointButton, "editSnapPointButton");
			this.editSnapPointButton.Name = "editSnapPointButton";
			this.editSnapPointButton.Click += new System.EventHandler(this.OnEditSnapPointClicked);
			// 
			// deleteSnapPointButton
			// 
			resources.ApplyResources(this.deleteSnapPointButton, "deleteSnapPointButton");
			this.deleteSnapPointButton.Name = "deleteSnapPointButton";
			this.deleteSnapPointButton.Click += new System.EventHandler(this.OnDeleteSnapPointClicked);
			// 
			// options
			// 
			resources.ApplyResources(this.options, "options");
			this.options.Name = "options";
			this.options.Click += new System.EventHandler(this.OnSnapOptionsClicked);
			// 
			// extendsGroupBox
			// 
			resources.ApplyResources(this.extendsGroupBox, "extendsGroupBox");
			this.extendsGroupBox.BackColorInternal = System.Drawing.Color.Transparent;
			this.extendsGroupBox.Controls.Add(this.extendsX);
			this.extendsGroupBox.Controls.Add(this.extendsY);
			this.extendsGroupBox.Controls.Add(this.extendsZ);
			this.extendsGroupBox.Controls.Add(this.filePath);
			this.extendsGroupBox.Controls.Add(this.fileName);
			this.extendsGroupBox.Controls.Add(this.label1);
			this.extendsGroupBox.Controls.Add(this.label2);
			this.extendsGroupBox.Controls.Add(this.label4);
			this.extendsGroupBox.Name = "extendsGroupBox";
			// 
			// extendsX
			// 
			this.extendsX.BackColor = System.Drawing.Color.Transparent;
			this.extendsX.Editable = false;
			this.extendsX.LabelWidth = 24;
			resources.ApplyResources(this.extendsX, "extendsX");
			this.extendsX.Name = "extendsX";
			this.extendsX.Value = 1;
			this.extendsX.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			// 
			// extendsY
			// 
			this.extendsY.BackColor = System.Drawing.Color.Transparent;
			this.extendsY.Editable = false;
			this.extendsY.LabelWidth = 24;
			resources.ApplyResources(this.extendsY, "extendsY");
			this.extendsY.Name = "extendsY";
			this.extendsY.Value = 1;
			this.extendsY.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			// 
			// extendsZ
			// 
			this.extendsZ.BackColor = System.Drawing.Color.Transparent;
			this.extendsZ.Editable = false;
			this.extendsZ.LabelWidth = 24;
			resources.ApplyResources(this.extendsZ, "extendsZ");
			this.extendsZ.Name = "extendsZ";
			this.extendsZ.Value = 1;
			this.extendsZ.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			// 
			// filePath
			// 
			this.filePath.BackColor = System.Drawing.Color.Transparent;
			this.filePath.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this.filePath, "filePath");
			this.filePath.Name = "filePath";
			// 
			// fileName
			// 
			this.fileName.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.fileName, "fileName");
			this.fileName.Name = "fileName";
			// 
			// label1
			// 
			this.label1.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// label2
			// 
			this.label2.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// label4
			// 
			this.label4.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.label4, "label4");
			this.label4.Name = "label4";
			// 
			// infoButton
			// 
			resources.ApplyResources(this.infoButton, "infoButton");
			this.infoButton.Name = "infoButton";
			this.infoButton.Click += new System.EventHandler(this.OnInfoClicked);
			// 
			// SnapEditDialog
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.infoButton);
			this.Controls.Add(this.extendsGroupBox);
			this.Controls.Add(this.snapGroupBox);
			this.Controls.Add(this.newSnapPointButton);
			this.Controls.Add(this.newSnapEdgeButton);
			this.Controls.Add(this.editSnapPointButton);
			this.Controls.Add(this.deleteSnapPointButton);
			this.Controls.Add(this.options);
			this.Controls.Add(this.panelBox);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
			this.Name = "SnapEditDialog";
			this.Controls.SetChildIndex(this.panelBox, 0);
			this.Controls.SetChildIndex(this.options, 0);
			this.Controls.SetChildIndex(this.deleteSnapPointButton, 0);
			this.Controls.SetChildIndex(this.editSnapPointButton, 0);
			this.Controls.SetChildIndex(this.newSnapEdgeButton, 0);
			this.Controls.SetChildIndex(this.newSnapPointButton, 0);
			this.Controls.SetChildIndex(this.snapGroupBox, 0);
			this.Controls.SetChildIndex(this.extendsGroupBox, 0);
			this.Controls.SetChildIndex(this.infoButton, 0);
			((System.ComponentModel.ISupportInitialize)(this.snapGroupBox)).EndInit();
			this.snapGroupBox.ResumeLayout(false);
			this.panelBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.extendsGroupBox)).EndInit();
			this.extendsGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.extendsX)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.extendsY)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.extendsZ)).EndInit();
			this.ResumeLayout(false);
		}



		#region Windows Designer Variables
		private Brivelin.CyGUI.Controls.NumericEditor extendsY;
		private Brivelin.CyGUI.Controls.NumericEditor extendsZ;
		private Brivelin.CyGUI.Controls.PathLabel filePath;
		private System.Windows.Forms.Label fileName;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label4;
		private Brivelin.CyGUI.Controls.NumericEditor extendsX;
		private System.Windows.Forms.Panel panelBox;
		private Infragistics.Win.Misc.UltraGroupBox snapGroupBox;
		private System.Windows.Forms.Button newSnapPointButton;
		private System.Windows.Forms.Button newSnapEdgeButton;
		private System.Windows.Forms.Button editSnapPointButton;
		private System.Windows.Forms.Button deleteSnapPointButton;
		private System.Windows.Forms.Button options;
		private System.Windows.Forms.ListBox pointList;
		private Infragistics.Win.Misc.UltraGroupBox extendsGroupBox;
		private System.Windows.Forms.Button infoButton;
		private BrivelinPreview preview;
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Copy of the preview's snap points, rebuilt by UpdateDialogData(false); edit reads the
		/// selected entry from it.
		/// </summary>
		Vector3List snapPoints;
		/// <summary>
		/// Display settings bound to the preview in the constructor and applied to it again only
		/// when the settings dialog closes with OK.
		/// </summary>
		VisuSettings settings;
		#endregion
	}
}
