namespace Brivelin.CyCore.Settings
{
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Controls;
    using Brivelin.CyGUI.Controls.ColorSelection;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Resources;
    using System.Windows.Forms;

    public partial class Snap3dSettingsPage : CyUserDialogPage
    {
        private UltraGroupBox groupBoxSnapPoints;
        private UltraCheckEditor checkSnapPointsVisible;
        private UltraGroupBox groupBoxMeasurements;
        private UltraCheckEditor checkShowMeasurements;
        private Label labelRadius;
        private Label labelColor;
        private Label labelTransparency;
        private Label labelHighlightColor;
        private NumericEditor numericTransparency;
        private NumericEditor numericRadius;
        private ColorSelector colorSnapPoint;
        private ColorSelector colorHighlight;
        private IContainer components;

        public Snap3dSettingsPage() : this(false)
        {
        }

        public Snap3dSettingsPage(bool preInitialize)
        {
            if (preInitialize)
            {
                base.preInitialized = true;
                ResourceManager manager = new ResourceManager(typeof(Snap3dSettingsPage));
                base.preInitSize = (Size)manager.GetObject("$this.Size");
                base.preInitText = manager.GetString("$this.Text");
            }
            else
            {
                this.InitializeLayout();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if ((disposing == true) && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if (this.updatingDialogData)
            {
                return UpdateDialogDataResult.NoOperation;
            }
            this.updatingDialogData = true;
            Snap3dSettings data = this.Data as Snap3dSettings;
            if (data == null)
            {
                this.updatingDialogData = false;
                return UpdateDialogDataResult.DataInvalid;
            }
            UpdateDialogDataResult successful = UpdateDialogDataResult.NoOperation;
            if (!updateDialogData)
            {
                this.checkSnapPointsVisible.Checked = data.SnapPointsVisible;
                this.numericRadius.Value = data.SnapPointRadius;
                this.colorSnapPoint.Color = data.SnapPointColor;
                this.colorHighlight.Color = data.SnapPointHighlightColor;
                this.numericTransparency.Value = data.SnapPointTransparency;
                this.checkShowMeasurements.Checked = data.ShowMeasurements;
                successful = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                data.SnapPointsVisible = this.checkSnapPointsVisible.Checked;
                data.SnapPointRadius = (int)this.numericRadius.Value;
                data.SnapPointColor = this.colorSnapPoint.Color;
                data.SnapPointHighlightColor = this.colorHighlight.Color;
                data.SnapPointTransparency = this.numericTransparency.Value;
                data.ShowMeasurements = this.checkShowMeasurements.Checked;
                successful = UpdateDialogDataResult.DataValidated;
            }
            this.UpdateControlStates();
            this.updatingDialogData = false;
            return successful;
        }

        private void UpdateControlStates()
        {
            if (this.checkSnapPointsVisible.Checked)
            {
                this.labelRadius.Enabled = true;
                this.numericRadius.Enabled = true;
                this.labelColor.Enabled = true;
                this.colorSnapPoint.Enabled = true;
                this.labelHighlightColor.Enabled = true;
                this.colorHighlight.Enabled = true;
                this.labelTransparency.Enabled = true;
                this.numericTransparency.Enabled = true;
            }
            else
            {
                this.labelRadius.Enabled = false;
                this.numericRadius.Enabled = false;
                this.labelColor.Enabled = false;
                this.colorSnapPoint.Enabled = false;
                this.labelHighlightColor.Enabled = false;
                this.colorHighlight.Enabled = false;
                this.labelTransparency.Enabled = false;
                this.numericTransparency.Enabled = false;
            }
        }

        public override void PostInitialize()
        {
            base.PostInitialize();
            this.InitializeLayout();
        }

        private void InitializeLayout()
        {
            ResourceManager manager = new ResourceManager(typeof(Snap3dSettingsPage));
            this.groupBoxSnapPoints = new UltraGroupBox();
            this.colorHighlight = new ColorSelector();
            this.colorSnapPoint = new ColorSelector();
            this.numericTransparency = new NumericEditor();
            this.numericRadius = new NumericEditor();
            this.labelTransparency = new Label();
            this.labelHighlightColor = new Label();
            this.labelColor = new Label();
            this.labelRadius = new Label();
            this.checkSnapPointsVisible = new UltraCheckEditor();
            this.groupBoxMeasurements = new UltraGroupBox();
            this.checkShowMeasurements = new UltraCheckEditor();
            ((ISupportInitialize)this.groupBoxSnapPoints).BeginInit();
            this.groupBoxSnapPoints.SuspendLayout();
            ((ISupportInitialize)this.numericTransparency).BeginInit();
            ((ISupportInitialize)this.numericRadius).BeginInit();
            ((ISupportInitialize)this.groupBoxMeasurements).BeginInit();
            this.groupBoxMeasurements.SuspendLayout();
            ((ISupportInitialize)this).BeginInit();
            this.SuspendLayout();

            this.groupBoxSnapPoints.AccessibleDescription = manager.GetString("groupBoxSnapPoints.AccessibleDescription");
            this.groupBoxSnapPoints.AccessibleName = manager.GetString("groupBoxSnapPoints.AccessibleName");
            this.groupBoxSnapPoints.Anchor = (AnchorStyles)manager.GetObject("groupBoxSnapPoints.Anchor");
            this.groupBoxSnapPoints.BackgroundImage = (Image)manager.GetObject("groupBoxSnapPoints.BackgroundImage");
            this.groupBoxSnapPoints.Controls.Add(this.colorHighlight);
            this.groupBoxSnapPoints.Controls.Add(this.colorSnapPoint);
            this.groupBoxSnapPoints.Controls.Add(this.numericTransparency);
            this.groupBoxSnapPoints.Controls.Add(this.numericRadius);
            this.groupBoxSnapPoints.Controls.Add(this.labelTransparency);
            this.groupBoxSnapPoints.Controls.Add(this.labelHighlightColor);
            this.groupBoxSnapPoints.Controls.Add(this.labelColor);
            this.groupBoxSnapPoints.Controls.Add(this.labelRadius);
            this.groupBoxSnapPoints.Controls.Add(this.checkSnapPointsVisible);
            this.groupBoxSnapPoints.Dock = (DockStyle)manager.GetObject("groupBoxSnapPoints.Dock");
            this.groupBoxSnapPoints.Enabled = (bool)manager.GetObject("groupBoxSnapPoints.Enabled");
            this.groupBoxSnapPoints.Font = (Font)manager.GetObject("groupBoxSnapPoints.Font");
            this.groupBoxSnapPoints.ImeMode = (ImeMode)manager.GetObject("groupBoxSnapPoints.ImeMode");
            this.groupBoxSnapPoints.Location = (Point)manager.GetObject("groupBoxSnapPoints.Location");
            this.groupBoxSnapPoints.Name = "groupBoxSnapPoints";
            this.groupBoxSnapPoints.RightToLeft = (RightToLeft)manager.GetObject("groupBoxSnapPoints.RightToLeft");
            this.groupBoxSnapPoints.Size = (Size)manager.GetObject("groupBoxSnapPoints.Size");
            this.groupBoxSnapPoints.SupportThemes = false;
            this.groupBoxSnapPoints.TabIndex = (int)manager.GetObject("groupBoxSnapPoints.TabIndex");
            this.groupBoxSnapPoints.Text = manager.GetString("groupBoxSnapPoints.Text");
            this.groupBoxSnapPoints.Visible = (bool)manager.GetObject("groupBoxSnapPoints.Visible");

            this.colorHighlight.AccessibleDescription = manager.GetString("colorHighlight.AccessibleDescription");
            this.colorHighlight.AccessibleName = manager.GetString("colorHighlight.AccessibleName");
            this.colorHighlight.Anchor = (AnchorStyles)manager.GetObject("colorHighlight.Anchor");
            this.colorHighlight.AutoScroll = (bool)manager.GetObject("colorHighlight.AutoScroll");
            this.colorHighlight.AutoScrollMargin = (Size)manager.GetObject("colorHighlight.AutoScrollMargin");
            this.colorHighlight.AutoScrollMinSize = (Size)manager.GetObject("colorHighlight.AutoScrollMinSize");
            this.colorHighlight.BackgroundImage = (Image)manager.GetObject("colorHighlight.BackgroundImage");
            this.colorHighlight.Color = Color.White;
            this.colorHighlight.Dock = (DockStyle)manager.GetObject("colorHighlight.Dock");
            this.colorHighlight.Enabled = (bool)manager.GetObject("colorHighlight.Enabled");
            this.colorHighlight.Font = (Font)manager.GetObject("colorHighlight.Font");
            this.colorHighlight.ImeMode = (ImeMode)manager.GetObject("colorHighlight.ImeMode");
            this.colorHighlight.Location = (Point)manager.GetObject("colorHighlight.Location");
            this.colorHighlight.Name = "colorHighlight";
            this.colorHighlight.ColorChanged += new System.EventHandler(this.OnDialogPageChanged);
            this.colorHighlight.RightToLeft = (RightToLeft)manager.GetObject("colorHighlight.RightToLeft");
            this.colorHighlight.Size = (Size)manager.GetObject("colorHighlight.Size");
            this.colorHighlight.TabIndex = (int)manager.GetObject("colorHighlight.TabIndex");
            this.colorHighlight.Visible = (bool)manager.GetObject("colorHighlight.Visible");

            this.colorSnapPoint.AccessibleDescription = manager.GetString("colorSnapPoint.AccessibleDescription");
            this.colorSnapPoint.AccessibleName = manager.GetString("colorSnapPoint.AccessibleName");
            this.colorSnapPoint.Anchor = (AnchorStyles)manager.GetObject("colorSnapPoint.Anchor");
            this.colorSnapPoint.AutoScroll = (bool)manager.GetObject("colorSnapPoint.AutoScroll");
            this.colorSnapPoint.AutoScrollMargin = (Size)manager.GetObject("colorSnapPoint.AutoScrollMargin");
            this.colorSnapPoint.AutoScrollMinSize = (Size)manager.GetObject("colorSnapPoint.AutoScrollMinSize");
            this.colorSnapPoint.BackgroundImage = (Image)manager.GetObject("colorSnapPoint.BackgroundImage");
            this.colorSnapPoint.Color = Color.White;
            this.colorSnapPoint.Dock = (DockStyle)manager.GetObject("colorSnapPoint.Dock");
            this.colorSnapPoint.Enabled = (bool)manager.GetObject("colorSnapPoint.Enabled");
            this.colorSnapPoint.Font = (Font)manager.GetObject("colorSnapPoint.Font");
            this.colorSnapPoint.ImeMode = (ImeMode)manager.GetObject("colorSnapPoint.ImeMode");
            this.colorSnapPoint.Location = (Point)manager.GetObject("colorSnapPoint.Location");
            this.colorSnapPoint.Name = "colorSnapPoint";
            this.colorSnapPoint.ColorChanged += new System.EventHandler(this.OnDialogPageChanged);
            this.colorSnapPoint.RightToLeft = (RightToLeft)manager.GetObject("colorSnapPoint.RightToLeft");
            this.colorSnapPoint.Size = (Size)manager.GetObject("colorSnapPoint.Size");
            this.colorSnapPoint.TabIndex = (int)manager.GetObject("colorSnapPoint.TabIndex");
            this.colorSnapPoint.Visible = (bool)manager.GetObject("colorSnapPoint.Visible");

            this.numericTransparency.AccessibleDescription = manager.GetString("numericTransparency.AccessibleDescription");
            this.numericTransparency.AccessibleName = manager.GetString("numericTransparency.AccessibleName");
            this.numericTransparency.Anchor = (AnchorStyles)manager.GetObject("numericTransparency.Anchor");
            this.numericTransparency.AutoScroll = (bool)manager.GetObject("numericTransparency.AutoScroll");
            this.numericTransparency.AutoScrollMargin = (Size)manager.GetObject("numericTransparency.AutoScrollMargin");
            this.numericTransparency.AutoScrollMinSize = (Size)manager.GetObject("numericTransparency.AutoScrollMinSize");
            this.numericTransparency.BackColor = Color.Transparent;
            this.numericTransparency.BackgroundImage = (Image)manager.GetObject("numericTransparency.BackgroundImage");
            this.numericTransparency.Dock = (DockStyle)manager.GetObject("numericTransparency.Dock");
            this.numericTransparency.Enabled = (bool)manager.GetObject("numericTransparency.Enabled");
            this.numericTransparency.Font = (Font)manager.GetObject("numericTransparency.Font");
            this.numericTransparency.ImeMode = (ImeMode)manager.GetObject("numericTransparency.ImeMode");
            this.numericTransparency.Location = (Point)manager.GetObject("numericTransparency.Location");
            this.numericTransparency.Name = "numericTransparency";
            this.numericTransparency.ValueChanged += new System.EventHandler(this.OnDialogPageChanged);
            this.numericTransparency.RightToLeft = (RightToLeft)manager.GetObject("numericTransparency.RightToLeft");
            this.numericTransparency.Size = (Size)manager.GetObject("numericTransparency.Size");
            this.numericTransparency.TabIndex = (int)manager.GetObject("numericTransparency.TabIndex");
            this.numericTransparency.Value = 1d;
            this.numericTransparency.ValueType = NumericValueType.Percentage;
            this.numericTransparency.Visible = (bool)manager.GetObject("numericTransparency.Visible");

            this.numericRadius.AccessibleDescription = manager.GetString("numericRadius.AccessibleDescription");
            this.numericRadius.AccessibleName = manager.GetString("numericRadius.AccessibleName");
            this.numericRadius.Anchor = (AnchorStyles)manager.GetObject("numericRadius.Anchor");
            this.numericRadius.AutoScroll = (bool)manager.GetObject("numericRadius.AutoScroll");
            this.numericRadius.AutoScrollMargin = (Size)manager.GetObject("numericRadius.AutoScrollMargin");
            this.numericRadius.AutoScrollMinSize = (Size)manager.GetObject("numericRadius.AutoScrollMinSize");
            this.numericRadius.BackColor = Color.Transparent;
            this.numericRadius.BackgroundImage = (Image)manager.GetObject("numericRadius.BackgroundImage");
            this.numericRadius.Dock = (DockStyle)manager.GetObject("numericRadius.Dock");
            this.numericRadius.Enabled = (bool)manager.GetObject("numericRadius.Enabled");
            this.numericRadius.Font = (Font)manager.GetObject("numericRadius.Font");
            this.numericRadius.ImeMode = (ImeMode)manager.GetObject("numericRadius.ImeMode");
            this.numericRadius.Location = (Point)manager.GetObject("numericRadius.Location");
            this.numericRadius.Name = "numericRadius";
            this.numericRadius.ValueChanged += new System.EventHandler(this.OnDialogPageChanged);
            this.numericRadius.RightToLeft = (RightToLeft)manager.GetObject("numericRadius.RightToLeft");
            this.numericRadius.Size = (Size)manager.GetObject("numericRadius.Size");
            this.numericRadius.TabIndex = (int)manager.GetObject("numericRadius.TabIndex");
            this.numericRadius.Value = 1d;
            this.numericRadius.Visible = (bool)manager.GetObject("numericRadius.Visible");

            this.labelTransparency.AccessibleDescription = manager.GetString("labelTransparency.AccessibleDescription");
            this.labelTransparency.AccessibleName = manager.GetString("labelTransparency.AccessibleName");
            this.labelTransparency.Anchor = (AnchorStyles)manager.GetObject("labelTransparency.Anchor");
            this.labelTransparency.AutoSize = (bool)manager.GetObject("labelTransparency.AutoSize");
            this.labelTransparency.Dock = (DockStyle)manager.GetObject("labelTransparency.Dock");
            this.labelTransparency.Enabled = (bool)manager.GetObject("labelTransparency.Enabled");
            this.labelTransparency.Font = (Font)manager.GetObject("labelTransparency.Font");
            this.labelTransparency.Image = (Image)manager.GetObject("labelTransparency.Image");
            this.labelTransparency.ImageAlign = (ContentAlignment)manager.GetObject("labelTransparency.ImageAlign");
            this.labelTransparency.ImageIndex = (int)manager.GetObject("labelTransparency.ImageIndex");
            this.labelTransparency.ImeMode = (ImeMode)manager.GetObject("labelTransparency.ImeMode");
            this.labelTransparency.Location = (Point)manager.GetObject("labelTransparency.Location");
            this.labelTransparency.Name = "labelTransparency";
            this.labelTransparency.RightToLeft = (RightToLeft)manager.GetObject("labelTransparency.RightToLeft");
            this.labelTransparency.Size = (Size)manager.GetObject("labelTransparency.Size");
            this.labelTransparency.TabIndex = (int)manager.GetObject("labelTransparency.TabIndex");
            this.labelTransparency.Text = manager.GetString("labelTransparency.Text");
            this.labelTransparency.TextAlign = (ContentAlignment)manager.GetObject("labelTransparency.TextAlign");
            this.labelTransparency.Visible = (bool)manager.GetObject("labelTransparency.Visible");

            this.labelHighlightColor.AccessibleDescription = manager.GetString("labelHighlightColor.AccessibleDescription");
            this.labelHighlightColor.AccessibleName = manager.GetString("labelHighlightColor.AccessibleName");
            this.labelHighlightColor.Anchor = (AnchorStyles)manager.GetObject("labelHighlightColor.Anchor");
            this.labelHighlightColor.AutoSize = (bool)manager.GetObject("labelHighlightColor.AutoSize");
            this.labelHighlightColor.Dock = (DockStyle)manager.GetObject("labelHighlightColor.Dock");
            this.labelHighlightColor.Enabled = (bool)manager.GetObject("labelHighlightColor.Enabled");
            this.labelHighlightColor.Font = (Font)manager.GetObject("labelHighlightColor.Font");
            this.labelHighlightColor.Image = (Image)manager.GetObject("labelHighlightColor.Image");
            this.labelHighlightColor.ImageAlign = (ContentAlignment)manager.GetObject("labelHighlightColor.ImageAlign");
            this.labelHighlightColor.ImageIndex = (int)manager.GetObject("labelHighlightColor.ImageIndex");
            this.labelHighlightColor.ImeMode = (ImeMode)manager.GetObject("labelHighlightColor.ImeMode");
            this.labelHighlightColor.Location = (Point)manager.GetObject("labelHighlightColor.Location");
            this.labelHighlightColor.Name = "labelHighlightColor";
            this.labelHighlightColor.RightToLeft = (RightToLeft)manager.GetObject("labelHighlightColor.RightToLeft");
            this.labelHighlightColor.Size = (Size)manager.GetObject("labelHighlightColor.Size");
            this.labelHighlightColor.TabIndex = (int)manager.GetObject("labelHighlightColor.TabIndex");
            this.labelHighlightColor.Text = manager.GetString("labelHighlightColor.Text");
            this.labelHighlightColor.TextAlign = (ContentAlignment)manager.GetObject("labelHighlightColor.TextAlign");
            this.labelHighlightColor.Visible = (bool)manager.GetObject("labelHighlightColor.Visible");

            this.labelColor.AccessibleDescription = manager.GetString("labelColor.AccessibleDescription");
            this.labelColor.AccessibleName = manager.GetString("labelColor.AccessibleName");
            this.labelColor.Anchor = (AnchorStyles)manager.GetObject("labelColor.Anchor");
            this.labelColor.AutoSize = (bool)manager.GetObject("labelColor.AutoSize");
            this.labelColor.Dock = (DockStyle)manager.GetObject("labelColor.Dock");
            this.labelColor.Enabled = (bool)manager.GetObject("labelColor.Enabled");
            this.labelColor.Font = (Font)manager.GetObject("labelColor.Font");
            this.labelColor.Image = (Image)manager.GetObject("labelColor.Image");
            this.labelColor.ImageAlign = (ContentAlignment)manager.GetObject("labelColor.ImageAlign");
            this.labelColor.ImageIndex = (int)manager.GetObject("labelColor.ImageIndex");
            this.labelColor.ImeMode = (ImeMode)manager.GetObject("labelColor.ImeMode");
            this.labelColor.Location = (Point)manager.GetObject("labelColor.Location");
            this.labelColor.Name = "labelColor";
            this.labelColor.RightToLeft = (RightToLeft)manager.GetObject("labelColor.RightToLeft");
            this.labelColor.Size = (Size)manager.GetObject("labelColor.Size");
            this.labelColor.TabIndex = (int)manager.GetObject("labelColor.TabIndex");
            this.labelColor.Text = manager.GetString("labelColor.Text");
            this.labelColor.TextAlign = (ContentAlignment)manager.GetObject("labelColor.TextAlign");
            this.labelColor.Visible = (bool)manager.GetObject("labelColor.Visible");

            this.labelRadius.AccessibleDescription = manager.GetString("labelRadius.AccessibleDescription");
            this.labelRadius.AccessibleName = manager.GetString("labelRadius.AccessibleName");
            this.labelRadius.Anchor = (AnchorStyles)manager.GetObject("labelRadius.Anchor");
            this.labelRadius.AutoSize = (bool)manager.GetObject("labelRadius.AutoSize");
            this.labelRadius.Dock = (DockStyle)manager.GetObject("labelRadius.Dock");
            this.labelRadius.Enabled = (bool)manager.GetObject("labelRadius.Enabled");
            this.labelRadius.Font = (Font)manager.GetObject("labelRadius.Font");
            this.labelRadius.Image = (Image)manager.GetObject("labelRadius.Image");
            this.labelRadius.ImageAlign = (ContentAlignment)manager.GetObject("labelRadius.ImageAlign");
            this.labelRadius.ImageIndex = (int)manager.GetObject("labelRadius.ImageIndex");
            this.labelRadius.ImeMode = (ImeMode)manager.GetObject("labelRadius.ImeMode");
            this.labelRadius.Location = (Point)manager.GetObject("labelRadius.Location");
            this.labelRadius.Name = "labelRadius";
            this.labelRadius.RightToLeft = (RightToLeft)manager.GetObject("labelRadius.RightToLeft");
            this.labelRadius.Size = (Size)manager.GetObject("labelRadius.Size");
            this.labelRadius.TabIndex = (int)manager.GetObject("labelRadius.TabIndex");
            this.labelRadius.Text = manager.GetString("labelRadius.Text");
            this.labelRadius.TextAlign = (ContentAlignment)manager.GetObject("labelRadius.TextAlign");
            this.labelRadius.Visible = (bool)manager.GetObject("labelRadius.Visible");

            this.checkSnapPointsVisible.AccessibleDescription = manager.GetString("checkSnapPointsVisible.AccessibleDescription");
            this.checkSnapPointsVisible.AccessibleName = manager.GetString("checkSnapPointsVisible.AccessibleName");
            this.checkSnapPointsVisible.Anchor = (AnchorStyles)manager.GetObject("checkSnapPointsVisible.Anchor");
            this.checkSnapPointsVisible.BackgroundImage = (Image)manager.GetObject("checkSnapPointsVisible.BackgroundImage");
            this.checkSnapPointsVisible.Dock = (DockStyle)manager.GetObject("checkSnapPointsVisible.Dock");
            this.checkSnapPointsVisible.Enabled = (bool)manager.GetObject("checkSnapPointsVisible.Enabled");
            this.checkSnapPointsVisible.Font = (Font)manager.GetObject("checkSnapPointsVisible.Font");
            this.checkSnapPointsVisible.ImeMode = (ImeMode)manager.GetObject("checkSnapPointsVisible.ImeMode");
            this.checkSnapPointsVisible.Location = (Point)manager.GetObject("checkSnapPointsVisible.Location");
            this.checkSnapPointsVisible.Name = "checkSnapPointsVisible";
            this.checkSnapPointsVisible.CheckedChanged += new System.EventHandler(this.OnDialogPageChanged);
            this.checkSnapPointsVisible.RightToLeft = (RightToLeft)manager.GetObject("checkSnapPointsVisible.RightToLeft");
            this.checkSnapPointsVisible.Size = (Size)manager.GetObject("checkSnapPointsVisible.Size");
            this.checkSnapPointsVisible.TabIndex = (int)manager.GetObject("checkSnapPointsVisible.TabIndex");
            this.checkSnapPointsVisible.Text = manager.GetString("checkSnapPointsVisible.Text");
            this.checkSnapPointsVisible.Visible = (bool)manager.GetObject("checkSnapPointsVisible.Visible");

            this.groupBoxMeasurements.AccessibleDescription = manager.GetString("groupBoxMeasurements.AccessibleDescription");
            this.groupBoxMeasurements.AccessibleName = manager.GetString("groupBoxMeasurements.AccessibleName");
            this.groupBoxMeasurements.Anchor = (AnchorStyles)manager.GetObject("groupBoxMeasurements.Anchor");
            this.groupBoxMeasurements.BackgroundImage = (Image)manager.GetObject("groupBoxMeasurements.BackgroundImage");
            this.groupBoxMeasurements.Controls.Add(this.checkShowMeasurements);
            this.groupBoxMeasurements.Dock = (DockStyle)manager.GetObject("groupBoxMeasurements.Dock");
            this.groupBoxMeasurements.Enabled = (bool)manager.GetObject("groupBoxMeasurements.Enabled");
            this.groupBoxMeasurements.Font = (Font)manager.GetObject("groupBoxMeasurements.Font");
            this.groupBoxMeasurements.ImeMode = (ImeMode)manager.GetObject("groupBoxMeasurements.ImeMode");
            this.groupBoxMeasurements.Location = (Point)manager.GetObject("groupBoxMeasurements.Location");
            this.groupBoxMeasurements.Name = "groupBoxMeasurements";
            this.groupBoxMeasurements.RightToLeft = (RightToLeft)manager.GetObject("groupBoxMeasurements.RightToLeft");
            this.groupBoxMeasurements.Size = (Size)manager.GetObject("groupBoxMeasurements.Size");
            this.groupBoxMeasurements.SupportThemes = false;
            this.groupBoxMeasurements.TabIndex = (int)manager.GetObject("groupBoxMeasurements.TabIndex");
            this.groupBoxMeasurements.Text = manager.GetString("groupBoxMeasurements.Text");
            this.groupBoxMeasurements.Visible = (bool)manager.GetObject("groupBoxMeasurements.Visible");

            this.checkShowMeasurements.AccessibleDescription = manager.GetString("checkShowMeasurements.AccessibleDescription");
            this.checkShowMeasurements.AccessibleName = manager.GetString("checkShowMeasurements.AccessibleName");
            this.checkShowMeasurements.Anchor = (AnchorStyles)manager.GetObject("checkShowMeasurements.Anchor");
            this.checkShowMeasurements.BackgroundImage = (Image)manager.GetObject("checkShowMeasurements.BackgroundImage");
            this.checkShowMeasurements.Dock = (DockStyle)manager.GetObject("checkShowMeasurements.Dock");
            this.checkShowMeasurements.Enabled = (bool)manager.GetObject("checkShowMeasurements.Enabled");
            this.checkShowMeasurements.Font = (Font)manager.GetObject("checkShowMeasurements.Font");
            this.checkShowMeasurements.ImeMode = (ImeMode)manager.GetObject("checkShowMeasurements.ImeMode");
            this.checkShowMeasurements.Location = (Point)manager.GetObject("checkShowMeasurements.Location");
            this.checkShowMeasurements.Name = "checkShowMeasurements";
            this.checkShowMeasurements.CheckedChanged += new System.EventHandler(this.OnDialogPageChanged);
            this.checkShowMeasurements.RightToLeft = (RightToLeft)manager.GetObject("checkShowMeasurements.RightToLeft");
            this.checkShowMeasurements.Size = (Size)manager.GetObject("checkShowMeasurements.Size");
            this.checkShowMeasurements.TabIndex = (int)manager.GetObject("checkShowMeasurements.TabIndex");
            this.checkShowMeasurements.Text = manager.GetString("checkShowMeasurements.Text");
            this.checkShowMeasurements.Visible = (bool)manager.GetObject("checkShowMeasurements.Visible");

            this.AccessibleDescription = manager.GetString("$this.AccessibleDescription");
            this.AccessibleName = manager.GetString("$this.AccessibleName");
            this.AutoScroll = (bool)manager.GetObject("$this.AutoScroll");
            this.AutoScrollMargin = (Size)manager.GetObject("$this.AutoScrollMargin");
            this.AutoScrollMinSize = (Size)manager.GetObject("$this.AutoScrollMinSize");
            this.BackgroundImage = (Image)manager.GetObject("$this.BackgroundImage");
            this.Controls.Add(this.groupBoxMeasurements);
            this.Controls.Add(this.groupBoxSnapPoints);
            this.Enabled = (bool)manager.GetObject("$this.Enabled");
            this.Font = (Font)manager.GetObject("$this.Font");
            this.ImeMode = (ImeMode)manager.GetObject("$this.ImeMode");
            this.Location = (Point)manager.GetObject("$this.Location");
            this.Name = "Snap3dSettingsPage";
            this.RightToLeft = (RightToLeft)manager.GetObject("$this.RightToLeft");
            this.Size = (Size)manager.GetObject("$this.Size");
            this.Text = manager.GetString("$this.Text");

            ((ISupportInitialize)this.groupBoxSnapPoints).EndInit();
            this.groupBoxSnapPoints.ResumeLayout(false);
            ((ISupportInitialize)this.numericTransparency).EndInit();
            ((ISupportInitialize)this.numericRadius).EndInit();
            ((ISupportInitialize)this.groupBoxMeasurements).EndInit();
            this.groupBoxMeasurements.ResumeLayout(false);
            ((ISupportInitialize)this).EndInit();
            this.ResumeLayout(false);
        }
    }
}
