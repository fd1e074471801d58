/*
 * Shows a floating CySlideDialog that hosts a BrivelinPreview control, configured in
 * InitializeComponent and exposed through PreviewControl. The control's ObjectClicked event is
 * re-raised as PreviewObjectClicked, with this window as the sender.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.Preview;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyGUI.Base
{
  /// <summary>
  /// PreviewToolWindow provides a dialog which appears to float above the main application window on the screen and provides
  /// the abillity to preview 2D/3D data.
  /// </summary>
  public class PreviewToolWindow : CySlideDialog
	{
	  private ICyDialogPreviewProvider _designTimePreview;
    private Preview.BrivelinPreview previewControl;
    private System.ComponentModel.IContainer components;

    /// <summary>
    /// Creates the window without an owner form.
    /// </summary>
    public PreviewToolWindow() : this(null)
    { }

    public PreviewToolWindow(Form owner) : base(owner, 0.1F)
    {
      InitializeComponent();
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      
      base.Dispose(disposing);
    }

    public BrivelinPreview PreviewControl
    {
      get
      {
        return previewControl;
      }
    }

    /// <summary>
    /// Stored only; nothing in this class reads it.
    /// </summary>
    internal ICyDialogPreviewProvider DesignTimePreview
    {
      get
      {
        return _designTimePreview;
      }
      set
      {
        _designTimePreview = value;
      }
    }

    public event PickedEventFunc PreviewObjectClicked = null;

    /// <summary>
    /// Raises PreviewObjectClicked and does nothing when it has no subscribers.
    /// </summary>
    public void OnPreviewObjectClicked(ObjectPickedEventArgs e)
    {
      if (PreviewObjectClicked != null)
      {
        PreviewObjectClicked(this, e);
      }
    }


    /// <summary>
    /// Casting with 'as' passes null for event arguments that are not ObjectPickedEventArgs.
    /// </summary>
    private void OnObjectClicked(object sender, IObjectPickedEventArgs e)
    {
      OnPreviewObjectClicked(e as ObjectPickedEventArgs);
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(PreviewToolWindow));
      this.previewControl = new Brivelin.Preview.BrivelinPreview();
      this.SuspendLayout();
      // 
      // previewControl
      // 
      this.previewControl.AccessibleDescription = resources.GetString("previewControl.AccessibleDescription");
      this.previewControl.AccessibleName = resources.GetString("previewControl.AccessibleName");
      this.previewControl.AllowDrop = true;
      this.previewControl.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("previewControl.Anchor")));
      this.previewControl.AutoScroll = ((System.Boolean)(resources.GetObject("previewControl.AutoScroll")));
      this.previewControl.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("previewControl.AutoScrollMargin")));
      this.previewControl.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("previewControl.AutoScrollMinSize")));
      this.previewControl.BackColor = Color.LightSteelBlue;
      this.previewControl.BackgroundBottomColor = Color.FromArgb(0, 127, 255, 127);
      this.previewControl.BackgroundColor = Color.FromArgb(176, 196, 222);
      this.previewControl.BackgroundHighColor = Color.FromArgb(0, 127, 127, 255);
      this.previewControl.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("previewControl.BackgroundImage")));
      this.previewControl.BackgroundLowColor = Color.FromArgb(0, 0, 102, 0);
      this.previewControl.BackgroundMode = ((BackgroundMode)(0));
      this.previewControl.BackgroundTopColor = Color.FromArgb(0, 0, 0, 102);
      this.previewControl.BackpicURL = "";
      this.previewControl.CurrentObject = null;
      this.previewControl.DisplayMode = Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured;
      this.previewControl.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("previewControl.Dock")));
      this.previewControl.DrawSnapGhost = true;
      this.previewControl.Enabled = ((System.Boolean)(resources.GetObject("previewControl.Enabled")));
      this.previewControl.FixedLineColor = System.Drawing.Color.Black;
      this.previewControl.FixedLines = false;
      this.previewControl.Font = ((System.Drawing.Font)(resources.GetObject("previewControl.Font")));
      this.previewControl.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("previewControl.ImeMode")));
      this.previewControl.InternalLightsOn = true;
      this.previewControl.Location = ((System.Drawing.Point)(resources.GetObject("previewControl.Location")));
      this.previewControl.MeasurementFactor = 1;
      this.previewControl.MeasurementLabel = "AngstroÌˆm";
      this.previewControl.MeasurementsVisible = true;
      this.previewControl.MenuEnabled = true;
      this.previewControl.Name = "previewControl";
      this.previewControl.ObjectsLightsOn = false;
      this.previewControl.ObjectURL = "";
      this.previewControl.Ortho = false;
      this.previewControl.PhiPsiLocked = false;
      this.previewControl.PickRadius = 7.5F;
      this.previewControl.RayAntialias = Preview.AntialiasMode.Light;
      this.previewControl.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("previewControl.RightToLeft")));
      this.previewControl.Size = ((System.Drawing.Size)(resources.GetObject("previewControl.Size")));
      this.previewControl.SnapEditing = false;
      this.previewControl.SnapEnabled = true;
      this.previewControl.SnapPointColor = Color.FromArgb(0, 127, 0, 0);
      this.previewControl.SnapPointHighlightColor = Color.FromArgb(0, 255, 255, 0);
      this.previewControl.SnapPointRadius = 16;
      this.previewControl.SnapPointsVisible = false;
      this.previewControl.SnapPointTransparency = 0.25f;
      this.previewControl.SnapRadius = 0.3;
      this.previewControl.SnapsOn = SnapFlags.SnapOnNothing | SnapFlags.SnapOnPoints | SnapFlags.SnapOnLines;
      this.previewControl.TabIndex = ((System.Int32)(resources.GetObject("previewControl.TabIndex")));
      this.previewControl.UIEnabled = true;
      this.previewControl.Visible = ((System.Boolean)(resources.GetObject("previewControl.Visible")));
      this.previewControl.Zoom = 100;
      this.previewControl.ObjectClicked +=new Brivelin.Preview.PickedEventFunc(OnObjectClicked);
      // 
      // PreviewToolWindow
      // 
      this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
      this.AccessibleName = resources.GetString("$this.AccessibleName");
      this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
      this.AutoScroll = ((System.Boolean)(resources.GetObject("$this.AutoScroll")));
      this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
      this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
      this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
      this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
      this.Controls.Add(this.previewControl);
      this.Enabled = ((System.Boolean)(resources.GetObject("$this.Enabled")));
      this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
      this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
      this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
      this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
      this.Name = "PreviewToolWindow";
      this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
      this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
      this.Text = resources.GetString("$this.Text");
      this.ResumeLayout(false);
    }
    #endregion
  }
}
