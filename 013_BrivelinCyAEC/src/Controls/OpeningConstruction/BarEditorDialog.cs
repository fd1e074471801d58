/*
 * Edits the bar arrangement held in the dialog's BarArrangementData. The user can start an empty
 * arrangement, import bars from a DXF drawing clipped to a rectangle, load or save arrangement
 * files, add a diagonal bar, delete selected bars and pick a profile from the owning construction.
 * OnInitDialog finds the construction three parents above the arrangement, fills the profile list
 * and rebinds every bar. UpdateDialogData then copies values between the controls and the data in
 * either direction, and the updatingDialogData flag keeps the control events it triggers from
 * re-entering. While the dialog is open, MQuadElement is added to the application-wide selectable
 * types and BSymbol removed, and OnFinishedDialog swaps them back.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Brivelin.CyAEC.Elements.OpeningConstruction;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;

namespace Brivelin.CyAEC.Controls.OpeningConstruction
{
	/// <summary>
	/// Modal editor dialog. Every handler reads its working data through this.Data and does nothing
	/// when that is not a BarArrangementData.
	/// </summary>
	public class BarEditorDialog : CyDialog
	{
		/// <summary>
		/// Rebuilt from the editor's document selection on each selection change and cleared after
		/// a delete. A non-zero count is what enables the delete button.
		/// </summary>
		private List<Elements.MQuadElement> _selectedRectangles = new List<Elements.MQuadElement>(1);
		/// <summary>
		/// Set only in OnInitDialog, when the arrangement has a parent and a grandparent. Combo box
		/// indices map one-to-one onto its Profiles list, and null disables profile selection.
		/// </summary>
		private Elements.OpeningConstruction.Construction _Cons;

		private System.Windows.Forms.Button _DefBarArrangementBtn;
		private System.Windows.Forms.Button _CopyBarArrangementBtn;
		private System.Windows.Forms.Button _DeleteBarArrangementBtn;
        private System.Windows.Forms.Button _AddBarArrBtn;
        private System.Windows.Forms.GroupBox _ArrangementGb;
        private NumericEditor _heightTb;
        private NumericEditor _widthTb;
        private System.Windows.Forms.Label _widthLbl;
        private System.Windows.Forms.Label _heightLbl;
        private System.Windows.Forms.Button _LoadFromFileBtn;
        private BarEditorControl _barEditorCtrl;
        private CatalogFileSelector _ProfilesPatternFs;
        private System.Windows.Forms.GroupBox _profileGb;
        private System.Windows.Forms.GroupBox _fileGb;
        private NumericEditor _depthTb;
        private NumericEditor _BarArrProfileWidth;
        private System.Windows.Forms.Label _profileDepth;
        private System.Windows.Forms.Label _profileWidth;
        private System.Windows.Forms.GroupBox _profileSelectionGb;
        private System.Windows.Forms.ComboBox _profilesCb;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		#region Conctructors
		/// <summary>
		/// Closes on OK, Cancel, Esc or the close box, as the creation flags request.
		/// </summary>
		public BarEditorDialog() : base (DialogCreateFlags.FinishOnOK | DialogCreateFlags.FinishOnCancel | DialogCreateFlags.CloseOnEsc | DialogCreateFlags.CloseOnClose)
		{
			InitializeComponent();

            ToolTips.SetToolTip(_DefBarArrangementBtn, AECResourceStrings.DefBarArrangementBtnTooltip);
            ToolTips.SetToolTip(_AddBarArrBtn, AECResourceStrings.DeleteBarArrangementBtnTooltip);
            ToolTips.SetToolTip(_LoadFromFileBtn, AECResourceStrings.LoadBarArrangementBtnTooltip);
			ToolTips.SetToolTip(_DeleteBarArrangementBtn, AECResourceStrings.DeleteSelectionBtnTooltip);
            ToolTips.SetToolTip(_CopyBarArrangementBtn, AECResourceStrings.CopyCurrentBarArrangementBtnTooltip);

			// Limits the catalog selector to bar arrangement files; choosing one raises
			// FileChanged, which OnAddProfileClick handles.
			_ProfilesPatternFs.FileTypeCategory = IOManager.IOCategories[AECCategoryType.BarArrangement];

			// The copy button opens this one-item menu below itself (On_DefResultsBtn_Click); the
			// item runs On_CopyBarArrangementBtn_Click.
			_CopyBarArrangementBtn.ContextMenu = new System.Windows.Forms.ContextMenu();
            _CopyBarArrangementBtn.ContextMenu.MenuItems.Add(AECResourceStrings.SaveFileMenuItemTitile, new EventHandler(On_CopyBarArrangementBtn_Click));

			// Width and depth edits raise OnDialogChanged, as the profile combo does explicitly
			// after it applies a profile.
			_BarArrProfileWidth.ValueChanged +=new EventHandler(this.OnDialogChanged);
			_depthTb.ValueChanged +=new EventHandler(this.OnDialogChanged);
		}
		#endregion

		#region Variables
		/// <summary>
		/// Static, so it is shared by all instances: set to the editor control in OnInitDialog and
		/// reset to null in OnFinishedDialog.
		/// </summary>
		internal static View2DControl _2DControl = null;
		/// <summary>
		/// Made selectable while the dialog is open so bar rectangles can be picked in the editor.
		/// </summary>
		internal static Type _SelectableRectType = typeof(Elements.MQuadElement);
		/// <summary>
		/// Made non-selectable while the dialog is open and restored afterwards.
		/// </summary>
		internal static Type _SelectableSymbolType = typeof(Brivelin.CyCore.Graphics2D.BSymbol);
		#endregion

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Get/Set Methods
		/// <summary>
		/// Yields null when Data is not bar arrangement data. The save handler writes whatever this
		/// returns.
		/// </summary>
		private BarArrangement BarArr
		{
			get
			{
				BarArrangementData barArrData = this.Data as BarArrangementData;
				if (barArrData != null)
					return barArrData.BarArrangement;
				return null;
			}
		}

		#endregion

		#region Event Handlers

        /// <summary>
        /// Replaces the current arrangement with a new one built from two null arguments.
        /// </summary>
        private void _NewBarArrBtn_Click(object sender, EventArgs e)
        {
            BarArrangementData selData = this.Data as BarArrangementData;
            if (selData != null)
            {
                selData.BarArrangement = new BarArrangement(null, null);
            }
        }

        /// <summary>
        /// Imports a DXF drawing. Lines are collected, and the first closed rectangular polygon
        /// becomes the clipping frame. If no rectangle is found, a message is shown and nothing
        /// changes. The lines are clipped to the frame, and the frame's bounding box sets the
        /// reference size: a frame from (0,0) to (1.2,2.0) gives RefWidth 1.2 and RefHeight 2.0.
        /// Each clipped line becomes a BarLine of a fresh arrangement, which replaces the current
        /// one after ComputeGeometry.
        /// </summary>
        private void _LoadFromFileBtn_Click(object sender, EventArgs e)
        {
            CyOpenFileDialog dlg = new CyOpenFileDialog(CyFileType.DXF);
            if (dlg.ShowDialog(this) != DialogResult.OK)
            {
                return;
            }
            
            IGraphics2DLoader v2DLoader = dlg.ChosenLoader as IGraphics2DLoader;
            if (v2DLoader == null)
            {
                return;
            }
            V2DObjectList v2DObjList = v2DLoader.Load(dlg.ChosenFile);
            if (v2DObjList == null)
            {
                return;
            }

            Line2List lines = new Line2List();
            Poly2List polys = new Poly2List();
            Poly2 angleCurvePoly = null;

            // Only V2DLine and V2DPolygon objects are considered; other object types are ignored.
            foreach (V2DObject v2DObj in v2DObjList)
            {
                V2DLine line = v2DObj as V2DLine;
                if (line != null)
                {
                    lines.Add(new Line2(line.Line));
                    continue;
                }
                V2DPolygon poly = v2DObj as V2DPolygon;
                if (poly != null)
                {
                    // Only a polygon's first contour is examined, and only the first rectangle
                    // found is taken as the frame. Later closed polygons, rectangular or not, are
                    // skipped.
                    if (angleCurvePoly == null && poly.Poly.Contours[0].Closed && poly.Poly.Contours[0].IsRectangle)
                    {
                        angleCurvePoly = new Poly2(poly.Poly.Contours[0]);
                        continue;
                    }
                    else
                    {
                        if (poly.Poly.Contours[0].Closed == false)
                        {
                            polys.Add(new Poly2(poly.Poly.Contours[0]));
                            continue;
                        }
                    }
                }

            }
            if (angleCurvePoly == null)
            {
                System.Windows.Forms.MessageBox.Show(AECResourceStrings.BarEditorDlg_missingRect);
                return;
            }
            // Replaces the collected line list with the result of clipping it against the frame
            // polygon.
            lines = angleCurvePoly.CreateClippedLines(lines, true);
            BarArrangementData selData = this.Data as BarArrangementData;
            if (selData != null)
            {
                BarArrangement pattern = new BarArrangement(null, null);
                BBox2 boundingBox = angleCurvePoly.GetBBox();
                pattern.RefWidth = boundingBox.Width;
                pattern.RefHeight = boundingBox.Height;
                foreach (Line2 line in lines)
                {
                    pattern.Bars.Add(new BarLine(pattern, line));
                }
                pattern.ComputeGeometry();
                selData.BarArrangement = pattern;
            }
        }

        /// <summary>
        /// Removes the BarEdge of each selected rectangle from the arrangement's bars, skipping
        /// null rectangles and rectangles without an edge.
        /// </summary>
        private void _DeleteBarArrangementBtn_Click(object sender, EventArgs e)
        {
            BarArrangementData selPatternData = this.Data as BarArrangementData;
            if (selPatternData != null)
            {
                if (selPatternData.BarArrangement != null)
                {
                    foreach (Elements.MQuadElement rect in _selectedRectangles)
                    {
                        if (rect != null)
                        {
                            if (rect.BarEdge != null)
                            {
                                bool b_removed = selPatternData.BarArrangement.Bars.Remove(rect.BarEdge);
                            }
                        }
                    }
                    // Recomputes the geometry, then reassigns the arrangement so the editor
                    // control shows the result. The selection is cleared because the removed
                    // rectangles no longer refer to bars.
                    selPatternData.BarArrangement.ComputeGeometry();
                    _barEditorCtrl.BarArrangement = selPatternData.BarArrangement;
                    _selectedRectangles.Clear();
                    EnableControls();
                }
            }
        }

        /// <summary>
        /// Opens the button's context menu just below its bottom edge.
        /// </summary>
        private void On_DefResultsBtn_Click(object sender, EventArgs e)
        {
            _CopyBarArrangementBtn.ContextMenu.Show(_CopyBarArrangementBtn, new System.Drawing.Point(0, _CopyBarArrangementBtn.Height));
        }

        /// <summary>
        /// Saves the current arrangement. It looks up the custom bar arrangement file type, opens a
        /// save dialog in that type's default folder, and writes with the chosen writer. It returns
        /// without writing if the type is not registered or the writer is not an
        /// IBarArrangementWriter.
        /// </summary>
        private void On_LoadFromFileBtn_Click(object sender, EventArgs e)
        {
            IORegister fileType = IOManager.IORegistry[AECManager.CustomBarArrangementFileTypeID];
            if (null == fileType)
            {
                return;
            }
            CySaveFileDialog dlg = new CySaveFileDialog(AECManager.CustomBarArrangementFileTypeID, fileType.Writers);
            dlg.InitialFolder = new FileSystemFolder(fileType.DefaultPaths.GetDefaultPath());
            if (DialogResult.OK == dlg.ShowDialog(this))
            {
                IBarArrangementWriter writer = dlg.ChosenWriter as IBarArrangementWriter;
                if (null == writer)
                {
                    return;
                }
                writer.Write(this.BarArr, dlg.ChosenFile);
            }
        }

        /// <summary>
        /// Adds one diagonal bar centred on the origin. It runs from the minimum to the maximum
        /// corner of the area contour's bounding box after that box is moved to the origin. For
        /// example, a box (2,1)-(4,5) has centre (3,3), so the bar runs from (-1,-2) to (1,2).
        /// </summary>
        private void On_CopyBarArrangementBtn_Click(object sender, EventArgs e)
        {
            BarArrangementData barArrData = this.Data as BarArrangementData;
            if (barArrData != null)
            {
                if (barArrData.BarArrangement != null)
                {
                    BBox2 barArrBBox;
                    if (barArrData.BarArrangement.AreaContour != null)
                    {
                        if (barArrData.BarArrangement.AreaContour.IsValid)
                        {
                            barArrBBox = barArrData.BarArrangement.AreaContour.GetBBox();
                            Vector2 BArrCenter = barArrBBox.GetCenter();
                            barArrBBox.Translate(-BArrCenter);
                        }
                        else
                        {
                            // With an invalid contour, a small default box is used, giving a bar
                            // from (-0.1,-0.1) to (0.1,0.1).
                            barArrBBox = new BBox2(-0.1, -0.1, 0.1, 0.1);
                        }
                    }
                    else
                    {
                        barArrBBox = new BBox2(-0.1, -0.1, 0.1, 0.1);
                    }
                    barArrData.BarArrangement.Bars.Add(new BarLine(barArrData.BarArrangement, new Line2(barArrBBox.min, barArrBBox.max)));
                    barArrData.BarArrangement.ComputeGeometry();
                    _barEditorCtrl.BarArrangement = barArrData.BarArrangement;
                }
            }
        }

		/// <summary>
		/// Loads the file chosen in the catalog selector with the loader registered for its
		/// extension. A non-null result is handed to UseNewArrangement; a missing file type, a
		/// missing loader or a null result leaves the data unchanged.
		/// </summary>
		private void OnAddProfileClick(object sender, CyGUI.Controls.FileChangedEventArgs e)
		{
            IORegister fileType = IOManager.IORegistry[AECManager.CustomBarArrangementFileTypeID];
            if (null == fileType)
            {
                return;
            }

            BarArrangementData barArrData = this.Data as BarArrangementData;
            if (barArrData == null) return;

            IBarArrangementLoader loader = fileType.FindLoaderByExtension(e.FileName) as IBarArrangementLoader;
            if (null == loader)
            {
                return;
            }

            BarArrangement arrangement = loader.Load(e.FileName);
            if (arrangement != null)
            {
                barArrData.UseNewArrangement(arrangement);
  
            }
        }

        /// <summary>
        /// Applies the chosen construction profile to the arrangement.
        /// </summary>
        private void _profilesCb_SelectedIndexChanged(object sender, EventArgs e)
        {
            // UpdateDialogData sets SelectedIndex while the flag is raised, so this returns early
            // to keep a refresh from being taken for a user choice.
            if (updatingDialogData == true)
            {
                return;
            }
            BarArrangementData barArrData = this.Data as BarArrangementData;
            if (barArrData != null)
            {
                if (_Cons != null)
                {
                    // The range check also rejects -1, the index when nothing is selected.
                    if (_profilesCb.SelectedIndex >= 0 && _profilesCb.SelectedIndex < _Cons.Profiles.Count)
                    {
                        Profile profile = _Cons.Profiles[_profilesCb.SelectedIndex];
                        barArrData.BarArrangement.SetProfile(profile);
                        // Update control
                        OnDialogChanged(sender, e);
                    }
                }
            }
        }

        /// <summary>
        /// If the sender is not a Document, UpdateSelections returns at once and the previous
        /// selection list is kept.
        /// </summary>
        private void _BarArrSctv_SelectionChanged(object sender, EventArgs e)
        {
            UpdateSelections(sender as Document, ref _selectedRectangles);
            EnableControls();
        }

		#region Private Methods

		/// <summary>
		/// Refills the list with the MQuadElement objects among the document's selected objects,
		/// ignoring other types.
		/// </summary>
		private void UpdateSelections(Document doc, ref List<Elements.MQuadElement> squareList)
		{
			if(doc == null)
			{
				return;
			}
            squareList.Clear();
			IIBaseObjectEnumerator selectedObjectsEnumerator = doc.SelectedObjects.GetEnumerator();
			try
			{
				while (selectedObjectsEnumerator.MoveNext())
				{
					Elements.MQuadElement square = selectedObjectsEnumerator.Current as Elements.MQuadElement;
					if (square != null)
					{
						squareList.Add(square);
					}
				}
			}
			finally
			{
				// The enumerator is disposed in finally only when it implements IDisposable, so an
				// early exit from the loop still releases it.
				IDisposable disposable = selectedObjectsEnumerator as IDisposable;
				if (disposable != null) disposable.Dispose();
			}
		}

		/// <summary>
		/// The profile controls depend on a known construction; deleting depends on at least one
		/// selected rectangle.
		/// </summary>
		private void EnableControls()
		{
            _profileSelectionGb.Enabled = _Cons != null;
            _profilesCb.Enabled = _Cons != null;
            _DeleteBarArrangementBtn.Enabled = _selectedRectangles.Count > 0;
		}
		#endregion

		#region OnInitDialog OnFinishingDialog OnFinishedDialog UpdateDialogData
		
		/// <summary>
		/// Prepares the dialog before the base class initializes it. It publishes the editor
		/// control, swaps the selectable types and resolves the owning construction from the
		/// arrangement's third parent.
		/// </summary>
		protected override void OnInitDialog(object sender, CyInitDialogEventArgs e)
		{
			_2DControl = (this._barEditorCtrl as View2DControl);

			Int32 index = Brivelin.CyCore.Application.Settings.Selection.SelectableObjectsList.Add(_SelectableRectType);
			Brivelin.CyCore.Application.Settings.Selection.SelectableObjectsList.Remove(_SelectableSymbolType);

            BarArrangementData barArrData = this.Data as BarArrangementData;
            if (barArrData != null)
            {
                if (barArrData.BarArrangement != null)
                {
                    if (barArrData.BarArrangement.Parent != null)
                    {
                        if (barArrData.BarArrangement.Parent.Parent != null)
                        {
                            _Cons = barArrData.BarArrangement.Parent.Parent.Parent;
                            // The combo box is filled in Profiles order so its indices match the
                            // list; it is cleared only when the grandparent exists.
                            _profilesCb.Items.Clear();
                            if (_Cons != null)
                            foreach (Profile profile in _Cons.Profiles)
                            {
                                Int32 itemIndex = _profilesCb.Items.Add(profile.Name);
                            }
                        }
                    }
                    // Each bar is rebound to the arrangement that contains it before the dialog is
                    // shown.
                    foreach (BarBase bar in barArrData.BarArrangement.Bars)
                    {
                        bar.ReconstructReferences(barArrData.BarArrangement);
                    }
                }
            }

			// Called last, so the state set above is already present when the base class
			// initializes.
			base.OnInitDialog (sender, e);
		}
		
		protected override void OnFinishingDialog(object sender, CyFinishDialogEventArgs e)
		{
			DialogResult dialogResult = e.Result;
		}

		/// <summary>
		/// Undoes OnInitDialog: clears the shared control reference and makes BSymbol selectable
		/// again instead of MQuadElement.
		/// </summary>
		protected override void OnFinishedDialog(object sender, CyFinishDialogEventArgs e)
		{
			_2DControl = null;
			Brivelin.CyCore.Application.Settings.Selection.SelectableObjectsList.Remove(_SelectableRectType);
			Int32 index = Brivelin.CyCore.Application.Settings.Selection.SelectableObjectsList.Add(_SelectableSymbolType);
			base.OnFinishedDialog (sender, e);
		}
		
		/// <summary>
		/// Moves values between controls and data. With true, it writes profile width and depth
		/// into DefaultProfile, recomputes geometry and reports AllItems. With false, it fills the
		/// controls from the data. It returns None when re-entered and TooltipsOnly when Data is
		/// not bar arrangement data.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(Boolean updateDialogData)
		{
            if (updatingDialogData == true)
            {
                return UpdateDialogDataResult.None;
            }
			BarArrangementData barArrData = this.Data as BarArrangementData;
			if (barArrData == null) return UpdateDialogDataResult.TooltipsOnly;

			// Raised for the whole update and reset in finally, even if an exception is thrown, so
			// control change events raised here are ignored.
			updatingDialogData = true;
			
			UpdateDialogDataResult result;
            try
            {
                if (updateDialogData == true)
                {
                    barArrData.BarArrangement.DefaultProfile.Width = _BarArrProfileWidth.Value;
                    barArrData.BarArrangement.DefaultProfile.Depth = _depthTb.Value;
                    barArrData.BarArrangement.ComputeGeometry();
                    result = UpdateDialogDataResult.AllItems;
                }
                else
                {
                    if (_Cons != null)
                    {
                        // IndexOf returns -1 for a profile not in the list, which clears the combo
                        // selection.
                        _profilesCb.SelectedIndex = _Cons.Profiles.IndexOf(barArrData.BarArrangement.Profile);
                    }
                    _BarArrProfileWidth.Value = barArrData.BarArrangement.DefaultProfile.Width;
                    _depthTb.Value = barArrData.BarArrangement.DefaultProfile.Depth;
                    // The reference width and height editors are read-only and only display the
                    // values taken from the arrangement.
                    _widthTb.Value = barArrData.BarArrangement.RefWidth;
                    _heightTb.Value = barArrData.BarArrangement.RefHeight;
                    result = UpdateDialogDataResult.Items | UpdateDialogDataResult.SelectionChanged | UpdateDialogDataResult.Visualization | UpdateDialogDataResult.ScopeBox;
                }
                // Both directions end by rebinding the editor control and refreshing the enabled
                // state.
                _barEditorCtrl.BarArrangement = barArrData.BarArrangement;
                EnableControls();
            }
            finally
            {
                updatingDialogData = false;
            }
            return result;
		}
		#endregion 

		#endregion

		#region Cleaned code of designer

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BarEditorDialog));
            this._DefBarArrangementBtn = new System.Windows.Forms.Button();
            this._CopyBarArrangementBtn = new System.Windows.Forms.Button();
            this._DeleteBarArrangementBtn = new System.Windows.Forms.Button();
            this._AddBarArrBtn = new System.Windows.Forms.Button();
            this._ArrangementGb = new System.Windows.Forms.GroupBox();
            this._heightTb = new Brivelin.CyGUI.Controls.NumericEditor();
            this._widthTb = new Brivelin.CyGUI.Controls.NumericEditor();
            this._widthLbl = new System.Windows.Forms.Label();
            this._heightLbl = new System.Windows.Forms.Label();
            this._LoadFromFileBtn = new System.Windows.Forms.Button();
            this._barEditorCtrl = new Brivelin.CyAEC.Controls.OpeningConstruction.BarEditorControl();
            this._ProfilesPatternFs = new Brivelin.CyGUI.Controls.CatalogFileSelector();
            this._profileGb = new System.Windows.Forms.GroupBox();
            this._depthTb = new Brivelin.CyGUI.Controls.NumericEditor();
            this._BarArrProfileWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this._profileDepth = new System.Windows.Forms.Label();
            this._profileWidth = new System.Windows.Forms.Label();
            this._profileSelectionGb = new System.Windows.Forms.GroupBox();
            this._profilesCb = new System.Windows.Forms.ComboBox();
            this._ArrangementGb.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._heightTb)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._widthTb)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._barEditorCtrl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._ProfilesPatternFs)).BeginInit();
            this._profileGb.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._depthTb)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._BarArrProfileWidth)).BeginInit();
            this._profileSelectionGb.SuspendLayout();
            this.SuspendLayout();
            // 
            // _DefBarArrangementBtn
            // 
            resources.ApplyResources(this._DefBarArrangementBtn, "_DefBarArrangementBtn");
            this._DefBarArrangementBtn.Name = "_DefBarArrangementBtn";
            this._DefBarArrangementBtn.Click += new System.EventHandler(this._NewBarArrBtn_Click);
            // 
            // _CopyBarArrangementBtn
            // 
            resources.ApplyResources(this._CopyBarArrangementBtn, "_CopyBarArrangementBtn");
            this._CopyBarArrangementBtn.Name = "_CopyBarArrangementBtn";
            this._CopyBarArrangementBtn.Click += new System.EventHandler(this.On_DefResultsBtn_Click);
            // 
            // _DeleteBarArrangementBtn
            // 
            resources.ApplyResources(this._DeleteBarArrangementBtn, "_DeleteBarArrangementBtn");
            this._DeleteBarArrangementBtn.Name = "_DeleteBarArrangementBtn";
            this._DeleteBarArrangementBtn.Click += new System.EventHandler(this._DeleteBarArrangementBtn_Click);
            // 
            // _AddBarArrBtn
            // 
            resources.ApplyResources(this._AddBarArrBtn, "_AddBarArrBtn");
            this._AddBarArrBtn.Name = "_AddBarArrBtn";
            this._AddBarArrBtn.Click += new System.EventHandler(this._LoadFromFileBtn_Click);
            // 
            // _ArrangementGb
            // 
            resources.ApplyResources(this._ArrangementGb, "_ArrangementGb");
            this._ArrangementGb.Controls.Add(this._heightTb);
            this._ArrangementGb.Controls.Add(this._widthTb);
            this._ArrangementGb.Controls.Add(this._widthLbl);
            this._ArrangementGb.Controls.Add(this._heightLbl);
            this._ArrangementGb.Name = "_ArrangementGb";
            this._ArrangementGb.TabStop = false;
            // 
            // _heightTb
            // 
            this._heightTb.BackColor = System.Drawing.Color.Transparent;
            this._heightTb.Editable = false;
            this._heightTb.LabelWidth = 24;
            resources.ApplyResources(this._heightTb, "_heightTb");
            this._heightTb.Name = "_heightTb";
            this._heightTb.Value = 1;
            this._heightTb.ValueType = Brivelin.CyGUI.Controls.NumericValueType.InputUnitsOnly;
            // 
            // _widthTb
            // 
            this._widthTb.BackColor = System.Drawing.Color.Transparent;
            this._widthTb.Editable = false;
            this._widthTb.LabelWidth = 24;
            resources.ApplyResources(this._widthTb, "_widthTb");
            this._widthTb.Name = "_widthTb";
            this._widthTb.Value = 1;
            this._widthTb.ValueType = Brivelin.CyGUI.Controls.NumericValueType.InputUnitsOnly;
            // 
            // _widthLbl
            // 
            this._widthLbl.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this._widthLbl, "_widthLbl");
            this._widthLbl.Name = "_widthLbl";
            // 
            // _heightLbl
            // 
            this._heightLbl.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this._heightLbl, "_heightLbl");
            this._heightLbl.Name = "_heightLbl";
            // 
            // _LoadFromFileBtn
            // 
            resources.ApplyResources(this._LoadFromFileBtn, "_LoadFromFileBtn");
            this._LoadFromFileBtn.Name = "_LoadFromFileBtn";
            this._LoadFromFileBtn.Click += new System.EventHandler(this.On_LoadFromFileBtn_Click);
            // 
            // _barEditorCtrl
            // 
            resources.ApplyResources(this._barEditorCtrl, "_barEditorCtrl");
            this._barEditorCtrl.BackColor = System.Drawing.Color.White;
            this._barEditorCtrl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._barEditorCtrl.Name = "_barEditorCtrl";
            this._barEditorCtrl.UserInteraction = true;
            this._barEditorCtrl.SelectionChanged += new System.EventHandler(this._BarArrSctv_SelectionChanged);
            // 
            // _ProfilesPatternFs
            // 
            resources.ApplyResources(this._ProfilesPatternFs, "_ProfilesPatternFs");
            this._ProfilesPatternFs.Name = "_ProfilesPatternFs";
            this._ProfilesPatternFs.FileChanged += new Brivelin.CyGUI.Controls.FileChangedEventHandler(this.OnAddProfileClick);
            // 
            // _profileGb
            // 
            resources.ApplyResources(this._profileGb, "_profileGb");
            this._profileGb.Controls.Add(this._depthTb);
            this._profileGb.Controls.Add(this._BarArrProfileWidth);
            this._profileGb.Controls.Add(this._profileDepth);
            this._profileGb.Controls.Add(this._profileWidth);
            this._profileGb.Name = "_profileGb";
            this._profileGb.TabStop = false;
            // 
            // _depthTb
            // 
            this._depthTb.BackColor = System.Drawing.Color.Transparent;
            this._depthTb.LabelWidth = 24;
            resources.ApplyResources(this._depthTb, "_depthTb");
            this._depthTb.Name = "_depthTb";
            this._depthTb.Value = 1;
            this._depthTb.ValueType = Brivelin.CyGUI.Controls.NumericValueType.InputUnitsOnly;
            // 
            // _BarArrProfileWidth
            // 
            this._BarArrProfileWidth.BackColor = System.Drawing.Color.Transparent;
            this._BarArrProfileWidth.LabelWidth = 24;
            resources.ApplyResources(this._BarArrProfileWidth, "_BarArrProfileWidth");
            this._BarArrProfileWidth.Name = "_BarArrProfileWidth";
            this._BarArrProfileWidth.Value = 1;
            this._BarArrProfileWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.InputUnitsOnly;
            // 
            // _profileDepth
            // 
            this._profileDepth.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this._profileDepth, "_profileDepth");
            this._profileDepth.Name = "_profileDepth";
            // 
            // _profileWidth
            // 
            this._profileWidth.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this._profileWidth, "_profileWidth");
            this._profileWidth.Name = "_profileWidth";
            // 
            // _profileSelectionGb
            // 
            resources.ApplyResources(this._profileSelectionGb, "_profileSelectionGb");
            this._profileSelectionGb.Controls.Add(this._profilesCb);
            this._profileSelectionGb.Name = "_profileSelectionGb";
            this._profileSelectionGb.TabStop = false;
            // 
            // _profilesCb
            // 
            this._profilesCb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._profilesCb.FormattingEnabled = true;
            resources.ApplyResources(this._profilesCb, "_profilesCb");
            this._profilesCb.Name = "_profilesCb";
            this._profilesCb.SelectedIndexChanged += new System.EventHandler(this._profilesCb_SelectedIndexChanged);
            // 
            // BarEditorDialog
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this._profileSelectionGb);
            this.Controls.Add(this._profileGb);
            this.Controls.Add(this._ProfilesPatternFs);
            this.Controls.Add(this._barEditorCtrl);
            this.Controls.Add(this._LoadFromFileBtn);
            this.Controls.Add(this._ArrangementGb);
            this.Controls.Add(this._DefBarArrangementBtn);
            this.Controls.Add(this._AddBarArrBtn);
            this.Controls.Add(this._DeleteBarArrangementBtn);
            this.Controls.Add(this._CopyBarArrangementBtn);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.Name = "BarEditorDialog";
            this.Controls.SetChildIndex(this._CopyBarArrangementBtn, 0);
            this.Controls.SetChildIndex(this._DeleteBarArrangementBtn, 0);
            this.Controls.SetChildIndex(this._AddBarArrBtn, 0);
            this.Controls.SetChildIndex(this._DefBarArrangementBtn, 0);
            this.Controls.SetChildIndex(this._ArrangementGb, 0);
            this.Controls.SetChildIndex(this._LoadFromFileBtn, 0);
            this.Controls.SetChildIndex(this._barEditorCtrl, 0);
            this.Controls.SetChildIndex(this._ProfilesPatternFs, 0);
            this.Controls.SetChildIndex(this._profileGb, 0);
            this.Controls.SetChildIndex(this._profileSelectionGb, 0);
            this._ArrangementGb.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._heightTb)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._widthTb)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._barEditorCtrl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._ProfilesPatternFs)).EndInit();
            this._profileGb.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._depthTb)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._BarArrProfileWidth)).EndInit();
            this._profileSelectionGb.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion
	}
}
