/*
 * A user control that edits one FillProperties object in place. ShowFillProperties stores the
 * object and calls UpdateDialogData(false) to copy its values into the controls. Edits in the
 * option set, combo boxes, check box, color selectors or texture picker then call
 * UpdateDialogData(true), which writes every control value back into that same object. The
 * isUpdating flag stops the two directions from triggering each other. After either direction,
 * UpdateTextureImage refreshes the preview and UpdateControlStates enables only the controls the
 * chosen fill style uses, while custom hatch edits are copied straight into the object's CHatch.
 */
namespace Brivelin.CyGUI.Drawing {

using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

public class FillPropertiesCtrl : UserControl {
  
  private Infragistics.Win.Misc.UltraGroupBox fillStyleGroupBox;
  private Infragistics.Win.Misc.UltraGroupBox colorGroupBox;
  private Brivelin.CyGUI.Controls.ColorSelection.ColorSelector backColorSelector;
  private Brivelin.CyGUI.Controls.ColorSelection.ColorSelector fillColorSelector;
  private Brivelin.CyGUI.Controls.LinearGradientModeComboBox gradientModeComboBox;
  private Brivelin.CyGUI.Controls.HatchStyleComboBox hatchStyleComboBox;
  private Label hatchStyleLabel;
  private Label gradientModeLabel;
  private Label backColorLabel;
  private Label fillColorLabel;
  private Infragistics.Win.Misc.UltraGroupBox textureGroupBox;
  private Label textureLabel;
  private Infragistics.Win.UltraWinEditors.UltraCheckEditor storeImagePathCheckEditor;
  private PictureBox texturePictureBox;
  private Brivelin.CyGUI.Controls.PathLabel imagePathLabel;
  private Infragistics.Win.UltraWinEditors.UltraOptionSet fillStyleOptionSet;
  private System.ComponentModel.IContainer components;
  /// <summary>
  /// True only while UpdateDialogData runs, so change events raised by its own control writes
  /// return NoOperation instead of re-entering.
  /// </summary>
  private bool isUpdating;
  private Infragistics.Win.Misc.UltraGroupBox customHatchGroupBox;
  private System.Windows.Forms.ImageList imageList;
  /// <summary>
  /// The object being edited, held by reference and written to directly on every edit; it stays
  /// null until ShowFillProperties is called.
  /// </summary>
  private Brivelin.CyGUI.Drawing.FillProperties fillProperties;
  private Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchSelector customHatchSelector;
  private Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchDatabase customHatchDatabase;

  public FillPropertiesCtrl() {

    this.customHatchDatabase = DrawUtil.CHatchDatabase;

    this.InitializeComponent();
    
    // Handlers are attached after InitializeComponent, so designer-set values raise no updates.
    // Before ShowFillProperties, these events make UpdateDialogData return DataTypeInvalid.
    this.fillStyleOptionSet.ValueChanged += new System.EventHandler(this.Control_ValueChanged);
    this.gradientModeComboBox.SelectedValueChanged += new System.EventHandler(this.Control_ValueChanged);
    this.hatchStyleComboBox.SelectedValueChanged += new System.EventHandler(this.Control_ValueChanged);
    this.storeImagePathCheckEditor.CheckedChanged += new System.EventHandler(this.Control_ValueChanged);
    this.fillColorSelector.ColorChanged += new System.EventHandler(this.Control_ValueChanged);
    this.backColorSelector.ColorChanged += new System.EventHandler(this.Control_ValueChanged);
    // Custom hatch changes bypass UpdateDialogData and are handled by
    // CustomHatchSelector_CustomHatchChanged.
    if (this.customHatchSelector != null) {
      this.customHatchSelector.CustomHatchChanged += this.CustomHatchSelector_CustomHatchChanged;
    }
  }

  /// <summary>
  /// Designer layout. The option set items carry the int DataValues 0, 1, 2, 3, 4 and 6, which
  /// UpdateDialogData and UpdateControlStates cast to FillStyle; no item has the value 5. The
  /// texture picture box Click handler is wired here, not in the constructor.
  /// </summary>
  private void InitializeComponent() {
    Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
    Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
    Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
    Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
    Infragistics.Win.ValueListItem valueListItem5 = new Infragistics.Win.ValueListItem();
    Infragistics.Win.ValueListItem valueListItem6 = new Infragistics.Win.ValueListItem();
    ComponentResourceManager resources = new ComponentResourceManager(typeof(FillPropertiesCtrl));
    this.components = new System.ComponentModel.Container();
    this.fillStyleGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
    this.fillStyleOptionSet = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
    this.colorGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
    this.backColorSelector = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
    this.fillColorSelector = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
    this.gradientModeComboBox = new Brivelin.CyGUI.Controls.LinearGradientModeComboBox();
    this.hatchStyleComboBox = new Brivelin.CyGUI.Controls.HatchStyleComboBox();
    this.hatchStyleLabel = new System.Windows.Forms.Label();
    this.gradientModeLabel = new System.Windows.Forms.Label();
    this.backColorLabel = new System.Windows.Forms.Label();
    this.fillColorLabel = new System.Windows.Forms.Label();
    this.textureGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
    this.textureLabel = new System.Windows.Forms.Label();
    this.storeImagePathCheckEditor = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
    this.texturePictureBox = new PictureBox();
    this.imagePathLabel = new Brivelin.CyGUI.Controls.PathLabel();
    this.customHatchGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
    this.customHatchSelector = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchSelector();
    this.imageList = new ImageList(this.components);
    ((System.ComponentModel.ISupportInitialize)(this.fillStyleGroupBox)).BeginInit();
    this.fillStyleGroupBox.SuspendLayout();
    ((System.ComponentModel.ISupportInitialize)(this.fillStyleOptionSet)).BeginInit();
    ((System.ComponentModel.ISupportInitialize)(this.colorGroupBox)).BeginInit();
    this.colorGroupBox.SuspendLayout();
    ((System.ComponentModel.ISupportInitialize)(this.gradientModeComboBox)).BeginInit();
    ((System.ComponentModel.ISupportInitialize)(this.hatchStyleComboBox)).BeginInit();
    ((System.ComponentModel.ISupportInitialize)(this.textureGroupBox)).BeginInit();
    this.textureGroupBox.SuspendLayout();
    ((System.ComponentModel.ISupportInitialize)(this.storeImagePathCheckEditor)).BeginInit();
    ((System.ComponentModel.ISupportInitialize)(this.texturePictureBox)).BeginInit();
    ((System.ComponentModel.ISupportInitialize)(this.customHatchGroupBox)).BeginInit();
    this.customHatchGroupBox.SuspendLayout();
    ((System.ComponentModel.ISupportInitialize)(this.customHatchSelector)).BeginInit();
    this.SuspendLayout();
    this.fillStyleGroupBox.Controls.Add(this.fillStyleOptionSet);
    resources.ApplyResources(this.fillStyleGroupBox, "aef");
    this.fillStyleGroupBox.Name = "aef";
    this.fillStyleOptionSet.BackColor = Color.Transparent;
    this.fillStyleOptionSet.BackColorInternal = Color.Transparent;
    this.fillStyleOptionSet.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
    valueListItem1.DataValue = 0;
    resources.ApplyResources(valueListItem1, "valueListItem1");
    valueListItem1.ForceApplyResources = "";
    valueListItem2.DataValue = 1;
    resources.ApplyResources(valueListItem2, "valueListItem2");
    valueListItem2.ForceApplyResources = "";
    valueListItem3.DataValue = 2;
    resources.ApplyResources(valueListItem3, "valueListItem3");
    valueListItem3.ForceApplyResources = "";
    valueListItem4.DataValue = 3;
    resources.ApplyResources(valueListItem4, "valueListItem4");
    valueListItem4.ForceApplyResources = "";
    valueListItem5.DataValue = 4;
    resources.ApplyResources(valueListItem5, "valueListItem5");
    valueListItem5.ForceApplyResources = "";
    valueListItem6.DataValue = 6;
    resources.ApplyResources(valueListItem6, "valueListItem6");
    valueListItem6.ForceApplyResources = "";
    this.fillStyleOptionSet.Items.AddRange(new Infragistics.Win.ValueListItem[]
                              {
                                  valueListItem1,
                                  valueListItem2,
                                  valueListItem3,
                                  valueListItem4,
                                  valueListItem5,
                                  valueListItem6});
    this.fillStyleOptionSet.ItemSpacingVertical = 4;
    resources.ApplyResources(this.fillStyleOptionSet, "aes");
    this.fillStyleOptionSet.Name = "aes";
    this.fillStyleOptionSet.TextIndentation = 2;
    this.colorGroupBox.Controls.Add(this.backColorSelector);
    this.colorGroupBox.Controls.Add(this.fillColorSelector);
    this.colorGroupBox.Controls.Add(this.gradientModeComboBox);
    this.colorGroupBox.Controls.Add(this.hatchStyleComboBox);
    this.colorGroupBox.Controls.Add(this.hatchStyleLabel);
    this.colorGroupBox.Controls.Add(this.gradientModeLabel);
    this.colorGroupBox.Controls.Add(this.backColorLabel);
    this.colorGroupBox.Controls.Add(this.fillColorLabel);
    resources.ApplyResources(this.colorGroupBox, "aeg");
    this.colorGroupBox.Name = "aeg";
    this.backColorSelector.Color = System.Drawing.Color.White;
    resources.ApplyResources(this.backColorSelector, "aeh");
    this.backColorSelector.Name = "aeh";
    this.fillColorSelector.Color = System.Drawing.Color.White;
    resources.ApplyResources(this.fillColorSelector, "aei");
    this.fillColorSelector.Name = "aei";
    this.gradientModeComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
    resources.ApplyResources(this.gradientModeComboBox, "aej");
    this.gradientModeComboBox.Name = "aej";
    this.hatchStyleComboBox.DrawMode = DrawMode.OwnerDrawVariable;
    this.hatchStyleComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
    resources.ApplyResources(this.hatchStyleComboBox, "aek");
    this.hatchStyleComboBox.Name = "aek";
    resources.ApplyResources(this.hatchStyleLabel, "ael");
    this.hatchStyleLabel.Name = "ael";
    resources.ApplyResources(this.gradientModeLabel, "aem");
    this.gradientModeLabel.Name = "aem";
    resources.ApplyResources(this.backColorLabel, "aen");
    this.backColorLabel.Name = "aen";
    resources.ApplyResources(this.fillColorLabel, "T");
    this.fillColorLabel.Name = "T";
    this.textureGroupBox.Controls.Add(this.textureLabel);
    this.textureGroupBox.Controls.Add(this.storeImagePathCheckEditor);
    this.textureGroupBox.Controls.Add(this.texturePictureBox);
    this.textureGroupBox.Controls.Add(this.imagePathLabel);
    resources.ApplyResources(this.textureGroupBox, "aeo");
    this.textureGroupBox.Name = "aeo";
    resources.ApplyResources(this.textureLabel, "H");
    this.textureLabel.Name = "H";
    resources.ApplyResources(this.storeImagePathCheckEditor, "aep");
    this.storeImagePathCheckEditor.Name = "aep";
    this.texturePictureBox.BorderStyle = BorderStyle.Fixed3D;
    this.texturePictureBox.Cursor = Cursors.Hand;
    resources.ApplyResources(this.texturePictureBox, "aeq");
    this.texturePictureBox.Name = "aeq";
    this.texturePictureBox.TabStop = false;
    this.texturePictureBox.Click += new System.EventHandler(this.TexturePictureBox_Click);
    resources.ApplyResources(this.imagePathLabel, "aer");
    this.imagePathLabel.Name = "aer";
    this.customHatchGroupBox.Controls.Add(this.customHatchSelector);
    resources.ApplyResources(this.customHatchGroupBox, "aev");
    this.customHatchGroupBox.Name = "aev";
    resources.ApplyResources(this.customHatchSelector, "aey");
    this.customHatchSelector.Name = "aey";
    this.imageList.ColorDepth = ColorDepth.Depth8Bit;
    resources.ApplyResources(this.imageList, "aew");
    this.imageList.TransparentColor = Color.Transparent;
    this.Controls.Add(this.customHatchGroupBox);    
    this.Controls.Add(this.textureGroupBox);
    this.Controls.Add(this.colorGroupBox);
    this.Controls.Add(this.fillStyleGroupBox);
    this.Name = "CyDocumentCreateDialog";
    resources.ApplyResources(this, "$this");
    ((System.ComponentModel.ISupportInitialize)(this.fillStyleGroupBox)).EndInit();
    this.fillStyleGroupBox.ResumeLayout(false);
    ((System.ComponentModel.ISupportInitialize)(this.fillStyleOptionSet)).EndInit();
    ((System.ComponentModel.ISupportInitialize)(this.colorGroupBox)).EndInit();
    this.colorGroupBox.ResumeLayout(false);
    this.colorGroupBox.PerformLayout();
    ((System.ComponentModel.ISupportInitialize)(this.gradientModeComboBox)).EndInit();
    ((System.ComponentModel.ISupportInitialize)(this.hatchStyleComboBox)).EndInit();
    ((System.ComponentModel.ISupportInitialize)(this.textureGroupBox)).EndInit();
    this.textureGroupBox.ResumeLayout(false);
    this.textureGroupBox.PerformLayout();
    ((System.ComponentModel.ISupportInitialize)(this.storeImagePathCheckEditor)).EndInit();
    ((System.ComponentModel.ISupportInitialize)(this.texturePictureBox)).EndInit();
    ((System.ComponentModel.ISupportInitialize)(this.customHatchGroupBox)).EndInit();
    this.customHatchGroupBox.ResumeLayout(false);
    ((System.ComponentModel.ISupportInitialize)(this.customHatchSelector)).EndInit();
    this.ResumeLayout(false);
  }

  /// <summary>
  /// components holds the image list; child controls are disposed by the base Control through the
  /// Controls collection.
  /// </summary>
  protected override void Dispose(bool disposing) {
    if (disposing && (this.components != null)) {
      this.components.Dispose();
    }
    base.Dispose(disposing);
  }

  /// <summary>
  /// Stores the chosen file as a path relative to the image file type's default paths when
  /// GetRelativePath returns one, and otherwise as the full path.
  /// </summary>
  private void TexturePictureBox_Click(object sender, System.EventArgs e) {
    Brivelin.CyGUI.CyOpenFileDialog openFileDialog = new Brivelin.CyGUI.CyOpenFileDialog();
    if (openFileDialog.ShowDialog(this) == DialogResult.OK) {
      string s = Brivelin.PrilaZo.IO.IOManager.IORegistry[Brivelin.PrilaZo.IO.CyFileType.Image].DefaultPaths.GetRelativePath(openFileDialog.ChosenFile);
      this.imagePathLabel.Text = (s == null) ? openFileDialog.ChosenFile : s;
      // Changing the label text raises no event this control listens to, so the write-back is
      // triggered by hand.
      this.Control_ValueChanged(this, (System.EventArgs)null);
    }
  }

  /// <summary>
  /// Handles control value changes and updates the fill properties accordingly.
  /// </summary>
  private void Control_ValueChanged(object sender, System.EventArgs e) {
    // Every edit rewrites all fields of fillProperties, not only the one that changed.
    this.UpdateDialogData(true);
  }

  /// <summary>
  /// Handles the custom hatch changed event.
  /// </summary>
  private void CustomHatchSelector_CustomHatchChanged(object sender, System.EventArgs e) {
    // Failures are logged with their stack trace and not rethrown, so the edit is dropped
    // silently.
    try {
      Brivelin.CyGUI.Drawing.FillProperties fillProperties = this.fillProperties;
      
      if (fillProperties == null) {
        return;
      }                

      // Values are copied into the existing CHatch instance, so the object keeps the same hatch
      // reference.
      fillProperties.CHatch.CopyValuesFrom(this.customHatchSelector.CHatch);
    } catch (System.Exception exc) {
      Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, LoggingType.Error);
    }
  }

  /// <summary>
  /// Validates/updates dialog data.
  /// </summary>
  /// <param name="updateProperties">True if dialog's data are to be validated, false if the dialog is to be updated from the fill properties.</param>
  protected UpdateDialogDataResult UpdateDialogData(bool updateProperties) {
    // Re-entrancy guard: writing control values in the load branch raises
    // ValueChanged/ColorChanged, which would call back into this method and write half-loaded
    // control values over the properties. While isUpdating is set those nested calls return
    // NoOperation. If a step below throws, the flag is still cleared so later edits are handled.
    if (this.isUpdating) {
      return UpdateDialogDataResult.NoOperation;
    }

    FillProperties fillProperties = this.fillProperties;
    if (fillProperties == null) {
      return UpdateDialogDataResult.DataTypeInvalid;
    }

    this.isUpdating = true;
    UpdateDialogDataResult result;
    try {
    if (updateProperties) {
      // The option set Value holds the int DataValue of the selected item, which is cast directly
      // to FillStyle.
      fillProperties.FillStyle = (FillStyle)this.fillStyleOptionSet.Value;
      fillProperties.FillColor = this.fillColorSelector.Color;
      fillProperties.BackColor = this.backColorSelector.Color;
      fillProperties.HatchStyle = this.hatchStyleComboBox.SelectedHatchStyle;
      fillProperties.LinearGradientMode = this.gradientModeComboBox.SelectedLinearGradientMode;
      // An empty label is stored as a null ImagePath.
      fillProperties.ImagePath = (this.imagePathLabel.Text.Length > 0) ? this.imagePathLabel.Text : null;
      fillProperties.StoreImagePath = this.storeImagePathCheckEditor.Checked;

      // The cached bitmap is disposed and cleared so UpdateTextureImage reloads it from the new
      // ImagePath. Without this, UpdateTextureImage would see a non-null Image and keep showing
      // the old file after the path changed.
      if (fillProperties.Image != null) {
        fillProperties.Image.Dispose();
        fillProperties.Image = null;
      }
      this.UpdateTextureImage(fillProperties);

      result = UpdateDialogDataResult.DataValidated;
    } else {
      // These setters raise change events, which return NoOperation because isUpdating is set.
      this.fillStyleOptionSet.Value = (int)fillProperties.FillStyle;
      this.fillColorSelector.Color = fillProperties.FillColor;
      this.backColorSelector.Color = fillProperties.BackColor;
      this.hatchStyleComboBox.SelectedHatchStyle = fillProperties.HatchStyle;
      this.gradientModeComboBox.SelectedLinearGradientMode = fillProperties.LinearGradientMode;
      this.imagePathLabel.Text = fillProperties.ImagePath;
      this.storeImagePathCheckEditor.Checked = fillProperties.StoreImagePath;
      this.UpdateTextureImage(fillProperties);

      result = UpdateDialogDataResult.DialogUpdated;
    }

    // UpdateControlStates reads fillStyleOptionSet.Value, so it has to run after the option set
    // holds the current style.
    this.UpdateControlStates();
    } finally {
      this.isUpdating = false;
    }
    return result;
  }

  /// <summary>
  /// Gets or sets a value that determines whether the editing of fill mode has been enabled.
  /// </summary>
  public bool FillStyleEditingEnabled {
    // Only the style choice is locked; UpdateControlStates still enables the other controls for
    // the current style.
    get {
      return this.fillStyleOptionSet.Enabled;
    }
    set {
      this.fillStyleOptionSet.Enabled = value;
    }
  }

  /// <summary>
  /// Updates the texture image.
  /// </summary>
  private void UpdateTextureImage(Brivelin.CyGUI.Drawing.FillProperties fillProperties) {
    // Loads a bitmap only when the style is Texture and none is cached. The path is resolved
    // against the image default paths, and a missing or empty path leaves Image null and the
    // preview blank.
    if (fillProperties == null)
      return;

    if (fillProperties.FillStyle == FillStyle.Texture) {
      if (fillProperties.Image == null) {
        string s = Brivelin.PrilaZo.IO.IOManager.IORegistry[Brivelin.PrilaZo.IO.CyFileType.Image].DefaultPaths.GetAbsolutePath(fillProperties.ImagePath);
        if ((s != null) && (s.Length > 0)) {
          if (System.IO.File.Exists(s)) {
            fillProperties.Image = new Bitmap(s);
          }
        }
      }
      this.texturePictureBox.Image = fillProperties.Image;

    } else {
      // For any other style only the preview is cleared; fillProperties.Image is left as it is.
      this.texturePictureBox.Image = (Image)null;
    }

    this.texturePictureBox.Refresh();
  }

  private void UpdateControlStates() {
    // Every style-dependent control is disabled first; the switch below then enables only those
    // the current style needs. A style with no case, such as CustomHatch, leaves all of them
    // disabled.
    this.fillColorLabel.Enabled = false;
    this.fillColorSelector.Enabled = false;
    this.backColorLabel.Enabled = false;
    this.backColorSelector.Enabled = false;
    this.hatchStyleLabel.Enabled = false;
    this.hatchStyleComboBox.Enabled = false;
    this.gradientModeLabel.Enabled = false;
    this.gradientModeComboBox.Enabled = false;
    this.textureLabel.Enabled = false;
    this.imagePathLabel.Enabled = false;
    this.storeImagePathCheckEditor.Enabled = false;
    this.texturePictureBox.Enabled = false;

    this.colorGroupBox.Enabled = true;
    this.customHatchGroupBox.Enabled = false;

    switch ((Brivelin.CyGUI.Drawing.FillStyle)this.fillStyleOptionSet.Value) {
      case Brivelin.CyGUI.Drawing.FillStyle.Solid:
        // The same fill color selector is relabelled per style, for example as the hatch
        // foreground or the gradient start color.
        this.fillColorLabel.Text = Brivelin.CyGUI.ResourceHelper.GetString("Color");
        this.fillColorLabel.Enabled = true;
        this.fillColorSelector.Enabled = true;
        break;
      case Brivelin.CyGUI.Drawing.FillStyle.Hatch:
        this.fillColorLabel.Text = Brivelin.CyGUI.ResourceHelper.GetString("HatchForeground");
        this.fillColorLabel.Enabled = true;
        this.fillColorSelector.Enabled = true;
        this.backColorLabel.Text = Brivelin.CyGUI.ResourceHelper.GetString("HatchBackground");
        this.backColorLabel.Enabled = true;
        this.backColorSelector.Enabled = true;
        this.hatchStyleLabel.Enabled = true;
        this.hatchStyleComboBox.Enabled = true;
        break;
      case Brivelin.CyGUI.Drawing.FillStyle.LinearGradient:
        this.fillColorLabel.Text = Brivelin.CyGUI.ResourceHelper.GetString("LinearGradientStartColor");
        this.fillColorLabel.Enabled = true;
        this.fillColorSelector.Enabled = true;
        this.backColorLabel.Text = Brivelin.CyGUI.ResourceHelper.GetString("LinearGradientEndColor");
        this.backColorLabel.Enabled = true;
        this.backColorSelector.Enabled = true;
        this.gradientModeLabel.Enabled = true;
        this.gradientModeComboBox.Enabled = true;
        break;
      case Brivelin.CyGUI.Drawing.FillStyle.Texture:
        this.textureLabel.Enabled = true;
        this.imagePathLabel.Enabled = true;
        this.storeImagePathCheckEditor.Enabled = true;
        this.texturePictureBox.Enabled = true;
        break;
    }

    // CustomHatch swaps groups: the whole color group is disabled and the custom hatch selector is
    // enabled.
    if ((Brivelin.CyGUI.Drawing.FillStyle)this.fillStyleOptionSet.Value == Brivelin.CyGUI.Drawing.FillStyle.CustomHatch) {
      this.colorGroupBox.Enabled = false;
      this.customHatchGroupBox.Enabled = true;
    }
  }

  /// <summary>
  /// Shows the specified fill properties in the dialog
  /// </summary>
  /// <param name="fillProperties">Fill properties.</param>
  public void ShowFillProperties(Brivelin.CyGUI.Drawing.FillProperties fillProperties) {
    // The field is assigned first, so a null argument is stored, then throws on the CHatch access
    // and is logged. The controls then keep their previous values.
    try {
      this.fillProperties = fillProperties;

      // Initialize the catalog, so the fill dialog matches the settings
      System.Collections.Generic.List<Brivelin.CyGUI.Drawing.CustomHatches.CustomHatch> chlist = new System.Collections.Generic.List<Brivelin.CyGUI.Drawing.CustomHatches.CustomHatch>();
      chlist.Add(this.fillProperties.CHatch);
      // The selector is given a one-item list holding this object's CHatch, selected at index 0,
      // before the controls are loaded.
      this.customHatchSelector.InitializeSelection(chlist, 0);

      UpdateDialogDataResult result = this.UpdateDialogData(false);

    } catch (System.Exception exc) {
      Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, LoggingType.Error);
    }
  }
}

}
