/*
 * Shows one object file in a 3D preview with its product and company details, its world extents
 * and an editable base height. When that base height changes, it writes the object back to the
 * same file. The constructor loads the object and fills the labels from defaults, then an info
 * chunk whose culture matches the application's replaces them. OnInitDialog records the starting
 * base in oldZ, UpdateDialogData converts between the object's DefaultZ and the base field, and
 * OnFinishingDialog pushes the field into the object and saves only when the recomputed base
 * differs from oldZ. RefreshControlLayout stretches the attributes page's groups and labels to the
 * page width.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTabControl;
using Brivelin.CyCatalog;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex.Files;
using Brivelin.CyMath;

namespace Brivelin.CyCatalog
{
	/// <summary>
    /// Dialog showing information about an object file.
	/// </summary>
	public class InfoObject : CyDialog
	{
        #region Private Members
        /// <summary>
        /// Path the object was loaded from and the path OnFinishingDialog saves back to; it is
        /// empty after the parameterless constructor.
        /// </summary>
        private string fileName;
        /// <summary>
        /// Info chunk decoded in the constructor; it stays null when the object has no info chunk
        /// or decoding returns null.
        /// </summary>
        private CygFileInfo fileInfo;
        /// <summary>
        /// Base height recorded when the dialog initialises; on OK it is compared with the new base
        /// to decide whether saving is needed.
        /// </summary>
        private double oldZ;
        /// <summary>
        /// World extents of the loaded object: x is shown as width, y as height and z as depth, and
        /// half of z is the offset between DefaultZ and the base value.
        /// </summary>
        private Vector3 bounds;
        #endregion

        #region InfoObject
        /// <summary>
        /// Constructor.
        /// </summary>
        public InfoObject()
            : base(DialogCreateFlags.IsNonModalDialog | DialogCreateFlags.TitleBar
            )
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            this.Icon = VersionResources.AppIcon;
            fileName = string.Empty;
        }

        /// <summary>
        /// Constructor that loads the given object file into the preview
        /// </summary> 
        public InfoObject(string fileName,
            string internalName) 
            : base(DialogCreateFlags.IsNonModalDialog | DialogCreateFlags.TitleBar
            )
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            this.Icon = VersionResources.AppIcon;
            this.fileName = fileName;

            // AddObject's result becomes the current object, and the null checks throughout the
            // class cover a file that could not be loaded.
            cygPreview.CurrentObject = cygPreview.AddObject(fileName);
            if (cygPreview.CurrentObject != null)
                // Disables moving
                cygPreview.CurrentObject.Moveable = false;
            cygPreview.ShowAll();

            // Default texts come first: the caller's internal name, the preview's ObjectURL and
            // the company strings from resources. A matching info chunk below replaces them.
            lblInternalContent.Text = internalName;
            lnkProductURL.SetValues(cygPreview.ObjectURL, cygPreview.ObjectURL);
            lblCompanyInternalContent.Text = ResourceHelper.GetString(R.AttrListCatalog.Company);
            lnkCompanyURL.SetValues(ResourceHelper.GetString( R.CoPyrights.CompanyLink), 
                ResourceHelper.GetString(R.CoPyrights.CompanyLink2));

            if (cygPreview.CurrentObject != null)
            {
                bounds = cygPreview.CurrentObject.GetWorldExtends();
                numericEditorWidth.Value = bounds.x;
                numericEditorDepth.Value = bounds.z;
                numericEditorHeight.Value = bounds.y;

                // Only non-visual chunks are scanned: a PDF chunk is handed to the PDF button,
                // with a later one replacing an earlier one, and an info chunk is decoded.
                foreach (FileChunk chunk in cygPreview.CurrentObject.NonVisualChunks)
                {
                    if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_PDF)
                        pdfButton.PdfChunk = chunk;
                    if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_INFO)
                    {
                        fileInfo = Brivelin.MeltaBex.Files.CygFile.DecodeInfoChunk(chunk);
                        if (fileInfo != null)
                        {
                            // Info text is applied only when the chunk's LCID equals the current
                            // culture's, so a chunk written for another language leaves the
                            // defaults in place.
                            if (fileInfo.CultureLCID == System.Windows.Forms.Application.CurrentCulture.LCID)
                            {
                                // Non-language related fields
                                lblInternalContent.Text = fileInfo.Product;
                                lnkProductURL.SetValues(fileInfo.ProductLink, fileInfo.ProductLinkText);
                                lblCompanyInternalContent.Text = fileInfo.Company;
                                lnkCompanyURL.SetValues(fileInfo.CompanyLink, fileInfo.CompanyLinkText);
                            }
                        }
                    }
                }
            }

            // Set to control
            pathLabel.Text = fileName;
            // Set tooltip, too
            ToolTips.SetToolTip(pathLabel, pathLabel.Text);
        }
        #endregion

        #region Dispose
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Events
        #region OnInitDialog
        /// <summary>
        /// Stores the initial object base
        /// </summary>
        protected override void OnInitDialog(object sender, CyInitDialogEventArgs e)
        {
            base.OnInitDialog(sender, e);
            // The base is the stored DefaultZ minus half of bounds.z; for DefaultZ 3 and bounds.z
            // 2 the base is 3 - 1 = 2.
            if (bounds != null)
                oldZ = cygPreview.CurrentObject.DefaultZ - 0.5 * bounds.z;
        }
        #endregion

        #region UpdateDialogData
        /// <summary>
        /// Custom update data of dialog
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // Re-entrancy guard: a call made while a transfer is under way does nothing.
            if (updatingDialogData)
                return UpdateDialogDataResult.NoOperation;

            // Returning before the flag is set keeps the flag from staying true when no object is
            // loaded.
            if (cygPreview.CurrentObject == null)
                return UpdateDialogDataResult.DataInvalid;

            updatingDialogData = true;

            //  Determine properties to modify here
            UpdateDialogDataResult ret;
            // True copies the field into the object; false copies the object into the field.
            if (updateDialogData)
            {
                // Update targets with dialog fields

                // Base -> Z
                // Set object origin by value in dialog fields
                if (cygPreview.CurrentObject != null)
                {
                    // Inverse of the base formula: a base of 5 with bounds.z 2 sets DefaultZ to 5
                    // + 1 = 6.
                    if (bounds != null)
                        cygPreview.CurrentObject.DefaultZ = numericEditorObjectBase.Value + 0.5 * bounds.z;
                }
                ret = UpdateDialogDataResult.DataValidated;
            }
            else
            {
                // Update Dialog fields with targets

                // Base -> Z
                // Put object origin from cyObject to dlg field
                if (cygPreview.CurrentObject != null)
                {
                    if (bounds != null)
                        numericEditorObjectBase.Value = cygPreview.CurrentObject.DefaultZ -
                            0.5 * bounds.z;
                }
                ret = UpdateDialogDataResult.DialogUpdated;
            }

            // The flag is cleared on both paths so later calls are not treated as nested.
            updatingDialogData = false;
            return ret;
        }
        #endregion

        #region OnFinishingDialog
        /// <summary>
        /// Called when dialog is finished
        /// </summary>
        protected override void OnFinishingDialog(object sender,CyFinishDialogEventArgs e)
		{
            base.OnFinishingDialog(sender, e);
            // Any result other than OK leaves the object and the file untouched.
            if (e.Result != DialogResult.OK)
                return;

            // Call custom update function
            UpdateDialogDataResult res = UpdateDialogData(true);

            // newZ stays 0 when no object is loaded; the save check below also requires an object.
            double newZ = 0;
            if (cygPreview.CurrentObject != null)
            {
                if (bounds != null)
                    newZ = cygPreview.CurrentObject.DefaultZ - 0.5 * bounds.z;
            }
            // Util.NearEqual gives a tolerant comparison, so a base that differs only by rounding
            // does not rewrite the file.
            if (cygPreview.CurrentObject != null && !Util.NearEqual(oldZ,newZ))
            {
                // Saving overwrites the file at fileName, and a false result is reported in an
                // error box.
                bool ok = cygPreview.SaveObject(cygPreview.CurrentObject,fileName);
                if (!ok)
                    MessageBox.Show(this, "The object file could not be saved:\n" + fileName,
                        Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
		}

        private void OnRefreshControlLayout(object sender, LayoutEventArgs e)
        {
            // Layout events for other controls or other properties are ignored; only a tab page
            // event whose AffectedProperty equals R.AttrListCatalog.Bounds triggers the relayout.
            if (e == null || !(e.AffectedControl is UltraTabPageControl) ||
                e.AffectedProperty != R.AttrListCatalog.Bounds)
                return;
            RefreshControlLayout();
        }

        private void RefreshControlLayout()
        {
            // Suspending layout keeps each resize below from raising its own layout pass.
            tbpgAttributes.SuspendLayout();
            Rectangle newRect = tbpgAttributes.ClientRectangle;
            // An 8-pixel margin on every side; the same gap is used between controls and to the
            // right edges below.
            newRect.Inflate(-8, -8);
            grpFileInfo.SetBounds(newRect.Location.X, newRect.Location.Y, newRect.Size.Width,
                grpFileInfo.Size.Height);
            // Product name and link end 8 pixels left of the PDF button, while the company fields
            // run to the group's right edge less 8.
            lblInternalContent.Width = pdfButton.Location.X - lblInternalContent.Location.X - 8;
            lnkProductURL.Width = pdfButton.Location.X - lnkProductURL.Location.X - 8;
            lblCompanyInternalContent.Width = grpFileInfo.Width - lblCompanyInternalContent.Location.X - 8;
            lnkCompanyURL.Width = grpFileInfo.Width - lnkCompanyURL.Location.X - 8;

            // The bounds group goes below the info group with an 8-pixel gap, keeping its own
            // height and taking the full inner width.
            newRect.Offset(0, grpFileInfo.Size.Height + 8);
            grpBounds.SetBounds(newRect.Location.X, newRect.Location.Y, newRect.Size.Width,
                grpBounds.Size.Height);
            pathLabel.Width = grpBounds.Width - pathLabel.Location.X - 8;

            tbpgAttributes.ResumeLayout();
        }
        #endregion

        #region InitializeComponent


        /// <summary>
        /// Designer-generated setup; most positions, sizes and texts come from the form's resources
        /// through ApplyResources, and the attributes page's Layout event is wired to
        /// OnRefreshControlLayout here.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = 
                new System.ComponentModel.ComponentResourceManager(typeof(InfoObject));
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = 
                new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = 
                new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.tabpg3DSound = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.pnlTopMiddle = new System.Windows.Forms.Panel();
            this.pnlPreview = new System.Windows.Forms.Panel();
            this.cygPreview = new Brivelin.Preview.BrivelinPreview();
            this.tbpgAttributes = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.grpBounds = new Infragistics.Win.Misc.UltraGroupBox();
            this.label7 = new System.Windows.Forms.Label();
            this.numericEditorObjectBase = new NumericEditor();
            this.numericEditorHeight = new NumericEditor();
            this.numericEditorDepth = new NumericEditor();
            this.numericEditorWidth = new NumericEditor();
            this.pathLabel = new PathLabel();
            this.label1 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.grpFileInfo = new Infragistics.Win.Misc.UltraGroupBox();
            this.pdfButton = new Brivelin.CyGUI.Controls.PdfChunkButton();
            this.lnkCompanyURL = new CyLinkLabel();
            this.lnkProductURL = new CyLinkLabel();
            this.label17 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.lblCompanyInternalContent = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.lblInternalContent = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.ultraTabControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.sharedControlsPage3 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.tabpg3DSound.SuspendLayout();
            this.pnlTopMiddle.SuspendLayout();
            this.pnlPreview.SuspendLayout();
            this.tbpgAttributes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpBounds)).BeginInit();
            this.grpBounds.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorObjectBase)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorDepth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.grpFileInfo)).BeginInit();
            this.grpFileInfo.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabControl1)).BeginInit();
            this.ultraTabControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabpg3DSound
            // 
            this.tabpg3DSound.Controls.Add(this.pnlTopMiddle);
            resources.ApplyResources(this.tabpg3DSound, "tabpg3DSound");
            this.tabpg3DSound.Name = "tabpg3DSound";
            // 
            // pnlTopMiddle
            // 
            this.pnlTopMiddle.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.pnlTopMiddle.Controls.Add(this.pnlPreview);
            resources.ApplyResources(this.pnlTopMiddle, "pnlTopMiddle");
            this.pnlTopMiddle.Name = "pnlTopMiddle";
            // 
            // pnlPreview
            // 
            this.pnlPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pnlPreview.Controls.Add(this.cygPreview);
            resources.ApplyResources(this.pnlPreview, "pnlPreview");
            this.pnlPreview.Name = "pnlPreview";
            // 
            // cygPreview
            // 
            this.cygPreview.AllowBrivelinTransfer = false;
            this.cygPreview.AllowDrop = true;
            this.cygPreview.BackgroundBottomColor = System.Drawing.Color.FromArgb(((int)(((byte)(127)))), ((int)(((byte)(255)))), ((int)(((byte)(127)))), ((int)(((byte)(0)))));
            this.cygPreview.BackgroundColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.cygPreview.BackgroundHighColor = System.Drawing.Color.FromArgb(((int)(((byte)(127)))), ((int)(((byte)(127)))), ((int)(((byte)(255)))), ((int)(((byte)(0)))));
            this.cygPreview.BackgroundLowColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(102)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.cygPreview.BackgroundMode = Brivelin.MeltaBex.Public.BackgroundMode.SingleColor;
            this.cygPreview.BackgroundTopColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(102)))), ((int)(((byte)(0)))));
            this.cygPreview.BackpicURL = "";
            this.cygPreview.CurrentObject = null;
            this.cygPreview.DisplayMode = Brivelin.MeltaBex.Public.DisplayMode.FullFeatured;
            resources.ApplyResources(this.cygPreview, "cygPreview");
            this.cygPreview.DrawSnapGhost = true;
            this.cygPreview.FixedLineColor = System.Drawing.Color.Black;
            this.cygPreview.FixedLines = false;
            this.cygPreview.InternalLightsOn = true;
            this.cygPreview.MaterialBasePath = "";
            this.cygPreview.MeasurementFactor = 1;
            this.cygPreview.MeasurementLabel = "";
            this.cygPreview.MeasurementsVisible = true;
            this.cygPreview.MenuEnabled = true;
            this.cygPreview.Name = "cygPreview";
            this.cygPreview.ObjectBasePath = "";
            this.cygPreview.ObjectsLightsOn = false;
            this.cygPreview.ObjectURL = "";
            this.cygPreview.Ortho = false;
            this.cygPreview.PhiPsiLocked = false;
            this.cygPreview.PickRadius = 7.5;
            this.cygPreview.RayAntialias = Brivelin.Preview.AntialiasMode.Light;
            this.cygPreview.ShowFaceNormals = false;
            this.cygPreview.ShowVertexNormals = false;
            this.cygPreview.SnapEditing = false;
            this.cygPreview.SnapEnabled = true;
            this.cygPreview.SnapPointColor = System.Drawing.Color.FromArgb(((int)(((byte)(127)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.cygPreview.SnapPointHighlightColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.cygPreview.SnapPointRadius = 16;
            this.cygPreview.SnapPointsVisible = false;
            this.cygPreview.SnapPointTransparency = 0.25;
            this.cygPreview.SnapRadius = 0.3;
            this.cygPreview.SnapsOn = Brivelin.MeltaBex.Public.SnapFlags.SnapOnFaces | Brivelin.MeltaBex.Public.SnapFlags.SnapOnPoints | Brivelin.MeltaBex.Public.SnapFlags.SnapOnEdges | Brivelin.MeltaBex.Public.SnapFlags.SnapOnLines;
            this.cygPreview.TextureBasePath = "";
            this.cygPreview.UIEnabled = true;
            this.cygPreview.Zoom = 100;
            // 
            // tbpgAttributes
            // 
            this.tbpgAttributes.Controls.Add(this.grpBounds);
            this.tbpgAttributes.Controls.Add(this.grpFileInfo);
            resources.ApplyResources(this.tbpgAttributes, "tbpgAttributes");
            this.tbpgAttributes.Name = "tbpgAttributes";
            this.tbpgAttributes.Layout += new System.Windows.Forms.LayoutEventHandler(this.OnRefreshControlLayout);
            // 
            // grpBounds
            // 
            resources.ApplyResources(this.grpBounds, "grpBounds");
            this.grpBounds.BackColorInternal = System.Drawing.Color.Transparent;
            this.grpBounds.Controls.Add(this.label7);
            this.grpBounds.Controls.Add(this.numericEditorObjectBase);
            this.grpBounds.Controls.Add(this.numericEditorHeight);
            this.grpBounds.Controls.Add(this.numericEditorDepth);
            this.grpBounds.Controls.Add(this.numericEditorWidth);
            this.grpBounds.Controls.Add(this.pathLabel);
            this.grpBounds.Controls.Add(this.label1);
            this.grpBounds.Controls.Add(this.label3);
            this.grpBounds.Controls.Add(this.label10);
            this.grpBounds.Controls.Add(this.label11);
            this.grpBounds.Name = "grpBounds";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.BackColor = System.Drawing.Color.Transparent;
            this.label7.Name = "label7";
            // 
            // numericEditorObjectBase
            // 
            this.numericEditorObjectBase.BackColor = System.Drawing.Color.Transparent;
            this.numericEditorObjectBase.LabelWidth = 24;
            resources.ApplyResources(this.numericEditorObjectBase, "numericEditorObjectBase");
            this.numericEditorObjectBase.MaxValue = 1000;
            this.numericEditorObjectBase.MinValue = -1000;
            this.numericEditorObjectBase.Name = "numericEditorObjectBase";
            this.numericEditorObjectBase.Value = 1;
            this.numericEditorObjectBase.ValueType = NumericValueType.Length;
            // 
            // numericEditorHeight
            // 
            this.numericEditorHeight.BackColor = System.Drawing.Color.Transparent;
            this.numericEditorHeight.Editable = false;
            this.numericEditorHeight.LabelWidth = 24;
            resources.ApplyResources(this.numericEditorHeight, "numericEditorHeight");
            this.numericEditorHeight.Name = "numericEditorHeight";
            this.numericEditorHeight.Value = 1;
            this.numericEditorHeight.ValueType = NumericValueType.Length;
            // 
            // numericEditorDepth
            // 
            this.numericEditorDepth.BackColor = System.Drawing.Color.Transparent;
            this.numericEditorDepth.Editable = false;
            this.numericEditorDepth.LabelWidth = 24;
            resources.ApplyResources(this.numericEditorDepth, "numericEditorDepth");
            this.numericEditorDepth.Name = "numericEditorDepth";
            this.numericEditorDepth.Value = 1;
            this.numericEditorDepth.ValueType = NumericValueType.Length;
            // 
            // numericEditorWidth
            // 
            this.numericEditorWidth.BackColor = System.Drawing.Color.Transparent;
            this.numericEditorWidth.Editable = false;
            this.numericEditorWidth.LabelWidth = 24;
            resources.ApplyResources(this.numericEditorWidth, "numericEditorWidth");
            this.numericEditorWidth.Name = "numericEditorWidth";
            this.numericEditorWidth.Value = 1;
            this.numericEditorWidth.ValueType = NumericValueType.Length;
            // 
            // pathLabel
            // 
            resources.ApplyResources(this.pathLabel, "pathLabel");
            this.pathLabel.BackColor = System.Drawing.Color.Transparent;
            this.pathLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.pathLabel.Name = "pathLabel";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.BackColor = System.Drawing.Color.Transparent;
            this.label1.Name = "label1";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.BackColor = System.Drawing.Color.Transparent;
            this.label3.Name = "label3";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.BackColor = System.Drawing.Color.Transparent;
            this.label10.Name = "label10";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.BackColor = System.Drawing.Color.Transparent;
            this.label11.Name = "label11";
            // 
            // grpFileInfo
            // 
            resources.ApplyResources(this.grpFileInfo, "grpFileInfo");
            this.grpFileInfo.BackColorInternal = System.Drawing.Color.Transparent;
            this.grpFileInfo.Controls.Add(this.pdfButton);
            this.grpFileInfo.Controls.Add(this.lnkCompanyURL);
            this.grpFileInfo.Controls.Add(this.lnkProductURL);
            this.grpFileInfo.Controls.Add(this.label17);
            this.grpFileInfo.Controls.Add(this.label18);
            this.grpFileInfo.Controls.Add(this.lblCompanyInternalContent);
            this.grpFileInfo.Controls.Add(this.label6);
            this.grpFileInfo.Controls.Add(this.lblInternalContent);
            this.grpFileInfo.Controls.Add(this.label5);
            this.grpFileInfo.Name = "grpFileInfo";
            // 
            // pdfButton
            // 
            resources.ApplyResources(this.pdfButton, "pdfButton");
            this.pdfButton.Name = "pdfButton";
            // 
            // lnkCompanyURL
            // 
            resources.ApplyResources(this.lnkCompanyURL, "lnkCompanyURL");
            this.lnkCompanyURL.Name = "lnkCompanyURL";
            this.lnkCompanyURL.TabStop = true;
            // 
            // lnkProductURL
            // 
            resources.ApplyResources(this.lnkProductURL, "lnkProductURL");
            this.lnkProductURL.Name = "lnkProductURL";
            this.lnkProductURL.TabStop = true;
            // 
            // label17
            // 
            resources.ApplyResources(this.label17, "label17");
            this.label17.BackColor = System.Drawing.Color.Transparent;
            this.label17.Name = "label17";
            // 
            // label18
            // 
            resources.ApplyResources(this.label18, "label18");
            this.label18.BackColor = System.Drawing.Color.Transparent;
            this.label18.Name = "label18";
            // 
            // lblCompanyInternalContent
            // 
            resources.ApplyResources(this.lblCompanyInternalContent, "lblCompanyInternalContent");
            this.lblCompanyInternalContent.BackColor = System.Drawing.Color.Transparent;
            this.lblCompanyInternalContent.Name = "lblCompanyInternalContent";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.BackColor = System.Drawing.Color.Transparent;
            this.label6.Name = "label6";
            // 
            // lblInternalContent
            // 
            resources.ApplyResources(this.lblInternalContent, "lblInternalContent");
            this.lblInternalContent.BackColor = System.Drawing.Color.Transparent;
            this.lblInternalContent.Name = "lblInternalContent";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.BackColor = System.Drawing.Color.Transparent;
            this.label5.Name = "label5";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.ultraTabControl1);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // ultraTabControl1
            // 
            this.ultraTabControl1.Controls.Add(this.sharedControlsPage3);
            this.ultraTabControl1.Controls.Add(this.tabpg3DSound);
            this.ultraTabControl1.Controls.Add(this.tbpgAttributes);
            resources.ApplyResources(this.ultraTabControl1, "ultraTabControl1");
            this.ultraTabControl1.Name = "ultraTabControl1";
            this.ultraTabControl1.SharedControlsPage = this.sharedControlsPage3;
            ultraTab1.TabPage = this.tabpg3DSound;
            resources.ApplyResources(ultraTab1, "ultraTab1");
            ultraTab2.TabPage = this.tbpgAttributes;
            resources.ApplyResources(ultraTab2, "ultraTab2");
            this.ultraTabControl1.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2});
            // 
            // sharedControlsPage3
            // 
            resources.ApplyResources(this.sharedControlsPage3, "sharedControlsPage3");
            this.sharedControlsPage3.Name = "sharedControlsPage3";
            // 
            // InfoObject
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.Name = "InfoObject";
            this.Controls.SetChildIndex(this.panel1, 0);
            this.tabpg3DSound.ResumeLayout(false);
            this.pnlTopMiddle.ResumeLayout(false);
            this.pnlPreview.ResumeLayout(false);
            this.tbpgAttributes.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grpBounds)).EndInit();
            this.grpBounds.ResumeLayout(false);
            this.grpBounds.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorObjectBase)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorDepth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditorWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.grpFileInfo)).EndInit();
            this.grpFileInfo.ResumeLayout(false);
            this.grpFileInfo.PerformLayout();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabControl1)).EndInit();
            this.ultraTabControl1.ResumeLayout(false);
            this.ResumeLayout(false);

		}
        #endregion
        #endregion

        #region Form Variables

        #region container
        private System.ComponentModel.IContainer components;
        #endregion

        #region UltraTabControl
        private System.Windows.Forms.Panel panel1;
        private Infragistics.Win.UltraWinTabControl.UltraTabControl ultraTabControl1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl tabpg3DSound;
        private System.Windows.Forms.Panel pnlTopMiddle;
        private System.Windows.Forms.Panel pnlPreview;
        /// <summary>
        /// Preview control that owns the loaded object; its CurrentObject is the object that all
        /// bounds and base calculations use.
        /// </summary>
        private Brivelin.Preview.BrivelinPreview cygPreview;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl tbpgAttributes;
        private Infragistics.Win.Misc.UltraGroupBox grpBounds;
        private System.Windows.Forms.Label label7;
        private NumericEditor numericEditorObjectBase;
        private NumericEditor numericEditorHeight;
        private NumericEditor numericEditorDepth;
        private NumericEditor numericEditorWidth;
        private PathLabel pathLabel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label11;
        private Infragistics.Win.Misc.UltraGroupBox grpFileInfo;
        private PdfChunkButton pdfButton;
        private CyLinkLabel lnkCompanyURL;
        private CyLinkLabel lnkProductURL;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Label lblCompanyInternalContent;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label lblInternalContent;
        private System.Windows.Forms.Label label5;
        private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage sharedControlsPage3;
        #endregion

        #endregion
    }
}
