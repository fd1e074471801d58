/*
 * Shows a RenderSettings object from Data in the page's controls and writes edits back to it.
 * UpdateDialogData does both jobs: with false it fills the controls, with true it stores them, and
 * the updatingDialogData flag blocks nested calls. With preInitialize true, the constructor only
 * reads the page size and caption from resources, and PostInitialize builds the controls later.
 * OnInitDialogPage sets the caption, a default file name and the checked state, and
 * OnFinishingDialogPage refuses OK on a checked page that has no file name. The width and height
 * handlers keep the ratio cached in imageProportion while aspect is preserved.
 */
#region Using directives

using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo.IO;

#endregion

namespace Brivelin.CyCore.Settings
{
    /// <summary> Render settings dialog page.
    /// </summary>
    public partial class RenderSettingsPage : CyUserDialogPage, ISupportPreInitialize
    {
        #region Member variables

        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        private CheckBox imagePreserveAspectRatio;
        private RadioButton imageUserDefined;
        private RadioButton imageAutomaticSize;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
        private Label imageWidthLabel;
        private Label imageHeightLabel;
        private NumericEditor imageWidth;
        private NumericEditor imageHeight;
        private Label label4;
        private PathLabel filenameLabel;
        private System.ComponentModel.IContainer components;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox3;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ToolTip toolTip;

        private System.Windows.Forms.Label label2;
        private NumericEditor compression; 
        /// <summary>
        /// Height divided by width, recomputed at the end of every UpdateDialogData; for example
        /// 600 / 800 gives 0.75, which the two ValueChanging handlers use to derive one side from
        /// the other.
        /// </summary>
        private double imageProportion;

        private System.Windows.Forms.CheckBox viewportRaytrace;
        private System.Windows.Forms.Button setupViewport;

        #endregion

        #region Construction/Destruction / Initialization

        public RenderSettingsPage()
            : this(false)
        {
        }

        /// <summary>
        /// With preInitialize true, no controls exist until PostInitialize runs; only the size and
        /// caption are known up to that point.
        /// </summary>
        public RenderSettingsPage(bool preInitialize)
        {
            if (preInitialize)
            {
                this.preInitialized = true;
                System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(RenderSettingsPage));
                this.preInitSize = (Size)resources.GetObject(A.UA.L(16062));
                this.preInitText = resources.GetString(A.UA.L(16083));
            }
            else
            {
                this.InitializeComponent();
            }
        }

        /// <summary>
        /// Peforms clean-up.
        /// </summary>
        protected override void Dispose (bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }

            base.Dispose(disposing);
        }
        #endregion

        #region Methods

        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // A call made while another is still copying returns NoOperation, so the flag must be
            // cleared on every exit path.
            if (this.updatingDialogData)
            {
                return UpdateDialogDataResult.NoOperation;
            }
            this.updatingDialogData = true;

            RenderSettings properties = this.Data as RenderSettings;
            if (properties == null)
            {
                // Clear the flag before this early return, otherwise every later call would stop
                // at the guard above.
                this.updatingDialogData = false;
                return UpdateDialogDataResult.DataInvalid;
            }

            UpdateDialogDataResult result;

            if (!updateDialogData)
            {
                // Loading the page resets FileChecked; only filenameLabel_Click sets it true
                // again.
                properties.FileChecked = false;
                this.imageHeight.Value = properties.ImageHeight;
                this.imageWidth.Value = properties.ImageWidth;
                this.filenameLabel.Text = properties.FileName;
                this.imagePreserveAspectRatio.Checked = properties.PreserveAspectRatio;
                this.imageUserDefined.Checked = properties.SizeUserDefined;
                this.compression.Value = properties.Compression;
                this.viewportRaytrace.Checked = properties.RaytraceView;
                result = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                properties.SizeUserDefined = this.imageUserDefined.Checked;
                // A user-defined size takes the editor values. Automatic size takes the size of
                // the active view's Form, and if the view is not a Form, the stored size stays as
                // it was.
                if (properties.SizeUserDefined == true)
                {
                    properties.ImageWidth = (int)this.imageWidth.Value;
                    properties.ImageHeight = (int)this.imageHeight.Value;
                }
                else
                {
                    Form win = Application.ActiveViewMap.View as Form;

                    if (win != null)
                    {
                        properties.ImageHeight = win.Height;
                        properties.ImageWidth = win.Width;
                    }
                }
                properties.PreserveAspectRatio = this.imagePreserveAspectRatio.Checked;
                // The editor holds a double, so compression is rounded to an int before it is
                // stored.
                properties.Compression = Brivelin.CyMath.Util.RoundToInt(this.compression.Value);
                properties.FileName = this.filenameLabel.Text;
                properties.SizeUserDefined = this.imageUserDefined.Checked;
                properties.RaytraceView = this.viewportRaytrace.Checked;
                // The file format follows the label's extension, so picking "a.png" instead of
                // "a.jpg" changes CurrentFileFormat here.
                properties.CurrentFileFormat = properties.GetFileFormat(Path.GetExtension(this.filenameLabel.Text));
                result = UpdateDialogDataResult.DataValidated;
            }

            // Runs in both directions, so the ratio follows whatever size was just loaded or
            // stored.
            this.imageProportion = (double) properties.ImageHeight / (double) properties.ImageWidth;

            // The size editors and the aspect checkbox can be used only in user-defined mode.
            if (this.imageUserDefined.Checked == true)
            {
                this.imageHeight.Enabled = true;
                this.imageWidth.Enabled = true;
                this.imagePreserveAspectRatio.Enabled = true;
            }
            else
            {
                this.imageHeight.Enabled = false;
                this.imageWidth.Enabled = false;
                this.imagePreserveAspectRatio.Enabled = false;
            }

            // Follows the raytrace checkbox only as of this call.
            this.setupViewport.Enabled = this.viewportRaytrace.Checked;
            
            this.toolTip.SetToolTip(this.filenameLabel, properties.FileName);

            this.updatingDialogData = false;

            return result;
        }

        #region Windows Forms Designer generated code

        /// <summary>
        /// Builds all controls and limits both size editors to 1..16384. UpdateDialogData replaces
        /// the values set here, such as 10 and 1.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RenderSettingsPage));
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.imageHeight = new Brivelin.CyGUI.Controls.NumericEditor ();
            this.imageWidth = new Brivelin.CyGUI.Controls.NumericEditor ();
            this.imageHeightLabel = new System.Windows.Forms.Label();
            this.imageWidthLabel = new System.Windows.Forms.Label();
            this.imagePreserveAspectRatio = new System.Windows.Forms.CheckBox();
            this.imageUserDefined = new System.Windows.Forms.RadioButton();
            this.imageAutomaticSize = new System.Windows.Forms.RadioButton();
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.setupViewport = new System.Windows.Forms.Button();
            this.viewportRaytrace = new System.Windows.Forms.CheckBox();
            this.filenameLabel = new Brivelin.CyGUI.Controls.PathLabel();
            this.label4 = new System.Windows.Forms.Label();
            this.ultraGroupBox3 = new Infragistics.Win.Misc.UltraGroupBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.compression = new Brivelin.CyGUI.Controls.NumericEditor ();
            this.label2 = new System.Windows.Forms.Label();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.imageHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).BeginInit();
            this.ultraGroupBox3.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compression)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.imageHeight);
            this.ultraGroupBox1.Controls.Add(this.imageWidth);
            this.ultraGroupBox1.Controls.Add(this.imageHeightLabel);
            this.ultraGroupBox1.Controls.Add(this.imageWidthLabel);
            this.ultraGroupBox1.Controls.Add(this.imagePreserveAspectRatio);
            this.ultraGroupBox1.Controls.Add(this.imageUserDefined);
            this.ultraGroupBox1.Controls.Add(this.imageAutomaticSize);
            resources.ApplyResources(this.ultraGroupBox1, A.UA.L(52653));
            this.ultraGroupBox1.Name = A.UA.L(52653);
            // 
            // imageHeight
            // 
            this.imageHeight.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.imageHeight, A.UA.L(37074));
            this.imageHeight.MaxValue = 16384;
            this.imageHeight.MinValue = 1;
            this.imageHeight.Name = A.UA.L(37074);
            this.imageHeight.Value = 10D;
            this.imageHeight.ValueChanging += new System.EventHandler(this.imageHeight_ValueChanging);
            // 
            // imageWidth
            // 
            this.imageWidth.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.imageWidth, A.UA.L(52680));
            this.imageWidth.MaxValue = 16384;
            this.imageWidth.MinValue = 1;
            this.imageWidth.Name = A.UA.L(52680);
            this.imageWidth.Value = 10D;
            this.imageWidth.ValueChanging += new System.EventHandler(this.imageWidth_ValueChanging);
            // 
            // imageHeightLabel
            // 
            resources.ApplyResources(this.imageHeightLabel, A.UA.L(10190));
            this.imageHeightLabel.Name = A.UA.L(10190);
            // 
            // imageWidthLabel
            // 
            resources.ApplyResources(this.imageWidthLabel, A.UA.L(10226));
            this.imageWidthLabel.Name = A.UA.L(10226);
            // 
            // imagePreserveAspectRatio
            // 
            resources.ApplyResources(this.imagePreserveAspectRatio, A.UA.L(52697));
            this.imagePreserveAspectRatio.Checked = true;
            this.imagePreserveAspectRatio.CheckState = System.Windows.Forms.CheckState.Checked;
            this.imagePreserveAspectRatio.Name = A.UA.L(52697);
            // 
            // imageUserDefined
            // 
            resources.ApplyResources(this.imageUserDefined, A.UA.L(52742));
            this.imageUserDefined.Name = A.UA.L(52742);
            // 
            // imageAutomaticSize
            // 
            resources.ApplyResources(this.imageAutomaticSize, A.UA.L(52777));
            this.imageAutomaticSize.Checked = true;
            this.imageAutomaticSize.Name = A.UA.L(52777);
            this.imageAutomaticSize.TabStop = true;
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.Controls.Add(this.setupViewport);
            this.ultraGroupBox2.Controls.Add(this.viewportRaytrace);
            resources.ApplyResources(this.ultraGroupBox2, A.UA.L(52802));
            this.ultraGroupBox2.Name = A.UA.L(52802);
            // 
            // setupViewport
            // 
            resources.ApplyResources(this.setupViewport, A.UA.L(52823));
            this.setupViewport.Name = A.UA.L(52823);
            this.setupViewport.UseVisualStyleBackColor = true;
            this.setupViewport.Click += new System.EventHandler(this.setupViewport_Click);
            // 
            // viewportRaytrace
            // 
            resources.ApplyResources(this.viewportRaytrace, A.UA.L(52858));
            this.viewportRaytrace.Checked = true;
            this.viewportRaytrace.CheckState = System.Windows.Forms.CheckState.Checked;
            this.viewportRaytrace.Name = A.UA.L(52858);
            // 
            // filenameLabel
            // 
            this.filenameLabel.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(this.filenameLabel, A.UA.L(52881));
            this.filenameLabel.Name = A.UA.L(52881);
            this.filenameLabel.Click += new System.EventHandler(this.filenameLabel_Click);
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, A.UA.L(52904));
            this.label4.Name = A.UA.L(52904);
            // 
            // ultraGroupBox3
            // 
            this.ultraGroupBox3.Controls.Add(this.panel1);
            resources.ApplyResources(this.ultraGroupBox3, A.UA.L(52927));
            this.ultraGroupBox3.Name = A.UA.L(52927);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.compression);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.label4);
            this.panel1.Controls.Add(this.filenameLabel);
            resources.ApplyResources(this.panel1, A.UA.L(52956));
            this.panel1.Name = A.UA.L(52956);
            // 
            // compression
            // 
            this.compression.BackColor = System.Drawing.Color.Transparent;
            this.compression.LabelWidth = 20;
            resources.ApplyResources(this.compression, A.UA.L(52983));
            this.compression.Name = A.UA.L(52983);
            this.compression.Value = 1D;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, A.UA.L(9254));
            this.label2.Name = A.UA.L(9254);
            // 
            // RenderSettingsPage
            // 
            this.Controls.Add(this.ultraGroupBox1);
            this.Controls.Add(this.ultraGroupBox2);
            this.Controls.Add(this.ultraGroupBox3);
            this.Name = A.UA.L(53012);
            resources.ApplyResources(this, A.UA.L(7918));
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            this.ultraGroupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.imageHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            this.ultraGroupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).EndInit();
            this.ultraGroupBox3.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.compression)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region Events

        /// <summary>
        /// Opens a save dialog in the folder of the current file. On OK, it updates only the label;
        /// the new name reaches properties.FileName on the next UpdateDialogData(true).
        /// </summary>
        private void filenameLabel_Click(object sender, EventArgs e)
        {
            RenderSettings properties = this.Data as RenderSettings;
            if (properties == null)
            {
                return;
            }

            CySaveFileDialog dlg = new CySaveFileDialog(CyFileType.Image);
            dlg.InitialFolder = new Brivelin.PrilaZo.IO.FileSystemFolder(Path.GetDirectoryName(this.filenameLabel.Text));
            dlg.InitialFile = this.filenameLabel.Text;
            if (dlg.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
            {
                this.filenameLabel.Text = dlg.ChosenFile;
                properties.FileChecked = true;
                // Tells listeners that the page content changed after a new file was chosen.
                OnDialogPageChanged(this, null);
            }
        }

        /// <summary>
        /// Derives width from height while aspect is preserved; with a ratio of 0.75, a height of
        /// 300 gives a width of 400.
        /// </summary>
        private void imageHeight_ValueChanging(object sender, EventArgs e)
        {
            RenderSettings properties = this.Data as RenderSettings;
            if (properties == null)
            {
                return;
            }

            if (this.imagePreserveAspectRatio.Checked)
            {
                this.imageWidth.Value = this.imageHeight.Value / this.imageProportion;
            }
        }

        /// <summary>
        /// The reverse of the height handler with the same ratio: a width of 400 times 0.75 gives a
        /// height of 300.
        /// </summary>
        private void imageWidth_ValueChanging(object sender, EventArgs e)
        {
            RenderSettings properties = this.Data as RenderSettings;
            if (properties == null)
            {
                return;
            }

            if (this.imagePreserveAspectRatio.Checked)
            {
                this.imageHeight.Value = this.imageWidth.Value * this.imageProportion;
            }
        }

        /// <summary>
        /// Prepares caption, file name and checked state before the base class runs. A parent
        /// BViewPoint supplies the caption and a default file name; with no such parent, the
        /// caption comes from the file name and group box 2 may be disabled.
        /// </summary>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            CyCore.Graphics3D.ViewPointProperties vp = null;

            // The loop does not stop at a match, so the last ViewPointProperties in
            // DialogDataObjects wins; without one, the parent's Props is used.
            foreach (BaseProperties bp in this.Data.DialogDataObjects)
            {
                if (bp == null)
                    continue;

                if (bp is CyCore.Graphics3D.ViewPointProperties)
                {
                    vp = bp as CyCore.Graphics3D.ViewPointProperties;
                }
            }

            RenderSettings rs = this.Data as RenderSettings;
            BViewPoint parent = rs != null ? rs.Parent as BViewPoint : null;

            if (parent != null)
            {
                this.Text = parent.Props.ObjectName;
                if (vp == null)
                {
                    vp = parent.Props;
                }

                // Only an empty string is replaced, not null. A viewpoint named "Front" gives
                // "Front.jpg" in the user's default image folder.
                if (rs.FileName == string.Empty)
                {
                    if (vp.ObjectName != string.Empty)
                    {
                        string currDir = IOManager.IORegistry[CyFileType.Image].DefaultPaths.GetUserPath();
                        rs.FileName = Path.Combine(currDir, vp.ObjectName + ".jpg"); 
                    }
                }

                this.IsChecked = rs.Create;
            }
            else if (rs != null)
            {
                if (rs.DisableAntialiasGroup)
                {
                    this.ultraGroupBox2.Enabled = false;
                }

                if (rs.FileName != null)
                {
                    if (rs.FileName != string.Empty)
                    {
                        this.Text = Path.GetFileNameWithoutExtension(rs.FileName);
                    }
                }

                this.IsChecked = rs.Create;
            }

            base.OnInitDialogPage(sender, e);
        }


        /// <summary>
        /// The base class runs first; the checks below apply only when the dialog is closing with
        /// OK.
        /// </summary>
        protected override void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e)
        {
            base.OnFinishingDialogPage(sender, e);

            if (e.Result != DialogResult.OK)
            {
                return;
            }

            // A checked page with no file name cancels the finish and shows a message; Create is
            // then left unchanged.
            if (this.filenameLabel.Text == string.Empty)
            {
                if (this.IsChecked)
                {
                    e.Cancel = true;
                    DialogResult res  = MessageBox.Show(ResourceHelper.GetString(A.UA.L(53049)), ((this.Data as RenderSettings).Parent as BViewPoint).Props.ObjectName);
                    return;
                }
            }

            // Create is stored only when the check above did not cancel.
            RenderSettings properties = this.Data as RenderSettings;
            if (properties != null)
            {
                properties.Create = this.IsChecked;
            }
        }

        /// <summary>
        /// Completes deferred construction: the base class first, then the controls.
        /// </summary>
        public override void PostInitialize()
        {
            base.PostInitialize();
            this.InitializeComponent();
        }

        /// <summary>
        /// Opens the raytrace settings of the parent viewpoint. It does nothing when Data is not a
        /// RenderSettings or its parent is not a BViewPoint.
        /// </summary>
        private void setupViewport_Click(object sender, EventArgs e)
        {
            RenderSettings settings = this.Data as RenderSettings;
            if (settings == null)
                return;

            if (settings.Parent == null)
                return;

            BViewPoint parent = settings.Parent as BViewPoint;
            if (parent != null)
            {
                parent.RaytraceProps.ShowDialog ();
            }
        }
        #endregion

        #endregion

    }
}
