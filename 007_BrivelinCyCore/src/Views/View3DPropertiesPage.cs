/*
 * Shows one editable object name for 3D view properties and copies it to and from the
 * View3DProperties bound as base.Data. InitializeComponent builds the label and text editor from
 * resources. It wires the editor's TextChanged and Leave events to the base page's change
 * notifications.
 */
using System;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;


/* Provide the page for a views properties dialog. 
 */

namespace Brivelin.CyCore.Views
{
  /// <summary>
  /// The Dialog page for view 3D properties selection.
  /// </summary>

  public class View3DPropertiesPage :
          CyUserDialogPage
  {
    #region Construction

    public View3DPropertiesPage  ()
    {
      // required for windows forms designer.
      InitializeComponent();
    }

    #endregion
    #region Clean up
    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if(disposing)
      {
        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose (disposing);
    }

    #endregion
    #region Data Interface

    /// <summary>
    /// Returns NoOperation on a nested call and DataInvalid when no View3DProperties is bound.
    /// Otherwise true writes the name into the properties, and false loads it into the editor.
    /// </summary>
    protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
    {
      if (updatingDialogData)
      {
        return UpdateDialogDataResult.NoOperation;
      }
      View3DProperties      props = base.Data as View3DProperties;
      if (props == null)
      {
        return UpdateDialogDataResult.DataInvalid;
      }

      // Set before copying and cleared just before the single return, so a call arriving during
      // the copy returns NoOperation.
      updatingDialogData  = true;
      UpdateDialogDataResult  retVal;
      if (updateDialogData)
      {
        /* Update the properties from the dialog. */

        props.ObjectName  = _ObjectName.Text;

        retVal            = UpdateDialogDataResult.DataValidated;
      }
      else
      {
        /* Update the dialog from the properties. */
        _ObjectName.Text  = props.ObjectName;

        retVal            = UpdateDialogDataResult.DialogUpdated;
      }
      updatingDialogData  = false;
      return retVal;
    }

    #endregion
    #region UI Controls

    private Label _GeneralLabel;
    private UltraTextEditor _ObjectName;

    private System.ComponentModel.IContainer
                                      components;

    /// <summary>
    /// Some template generated UI code.
    /// </summary>

    private void  InitializeComponent()
    {
      System.Resources.ResourceManager resources =
          new System.Resources.ResourceManager(typeof(View3DPropertiesPage));
      this._GeneralLabel = new System.Windows.Forms.Label();
      this._ObjectName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      ((System.ComponentModel.ISupportInitialize)(this._ObjectName)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
      this.SuspendLayout();
      // _GeneralLabel
      this._GeneralLabel.AccessibleDescription = resources.GetString("_GeneralLabel.AccessibleDescription");
      this._GeneralLabel.AccessibleName = resources.GetString("_GeneralLabel.AccessibleName");
      this._GeneralLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("_GeneralLabel.Anchor")));
      this._GeneralLabel.AutoSize = ((bool)(resources.GetObject("_GeneralLabel.AutoSize")));
      this._GeneralLabel.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("_GeneralLabel.Dock")));
      this._GeneralLabel.Enabled = ((bool)(resources.GetObject("_GeneralLabel.Enabled")));
      this._GeneralLabel.Font = ((System.Drawing.Font)(resources.GetObject("_GeneralLabel.Font")));
      this._GeneralLabel.Image = ((System.Drawing.Image)(resources.GetObject("_GeneralLabel.Image")));
      this._GeneralLabel.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("_GeneralLabel.ImageAlign")));
      this._GeneralLabel.ImageIndex = ((int)(resources.GetObject("_GeneralLabel.ImageIndex")));
      this._GeneralLabel.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("_GeneralLabel.ImeMode")));
      this._GeneralLabel.Location = ((System.Drawing.Point)(resources.GetObject("_GeneralLabel.Location")));
      this._GeneralLabel.Name = "_GeneralLabel";
      this._GeneralLabel.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("_GeneralLabel.RightToLeft")));
      this._GeneralLabel.Size = ((System.Drawing.Size)(resources.GetObject("_GeneralLabel.Size")));
      this._GeneralLabel.TabIndex = ((int)(resources.GetObject("_GeneralLabel.TabIndex")));
      this._GeneralLabel.Text = resources.GetString("_GeneralLabel.Text");
      this._GeneralLabel.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("_GeneralLabel.TextAlign")));
      this._GeneralLabel.Visible = ((bool)(resources.GetObject("_GeneralLabel.Visible")));
      // _ObjectName
      this._ObjectName.AccessibleDescription = resources.GetString("_ObjectName.AccessibleDescription");
      this._ObjectName.AccessibleName = resources.GetString("_ObjectName.AccessibleName");
      this._ObjectName.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("_ObjectName.Anchor")));
      this._ObjectName.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("_ObjectName.BackgroundImage")));
      this._ObjectName.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("_ObjectName.Dock")));
      this._ObjectName.Enabled = ((bool)(resources.GetObject("_ObjectName.Enabled")));
      this._ObjectName.Font = ((System.Drawing.Font)(resources.GetObject("_ObjectName.Font")));
      this._ObjectName.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("_ObjectName.ImeMode")));
      this._ObjectName.Location = ((System.Drawing.Point)(resources.GetObject("_ObjectName.Location")));
      this._ObjectName.Multiline = ((bool)(resources.GetObject("_ObjectName.Multiline")));
      this._ObjectName.Name = "_ObjectName";
      this._ObjectName.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("_ObjectName.RightToLeft")));
      this._ObjectName.Size = ((System.Drawing.Size)(resources.GetObject("_ObjectName.Size")));
      this._ObjectName.TabIndex = ((int)(resources.GetObject("_ObjectName.TabIndex")));
      this._ObjectName.Text = resources.GetString("_ObjectName.Text");
      this._ObjectName.Visible = ((bool)(resources.GetObject("_ObjectName.Visible")));
      this._ObjectName.Leave += new System.EventHandler(this.OnDialogPageMayChanged);
      this._ObjectName.TextChanged += new System.EventHandler(this.OnDialogPageChanging);
      // View3DPropertiesPage
      this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
      this.AccessibleName = resources.GetString("$this.AccessibleName");
      this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
      this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
      this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
      this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
      this.Controls.Add(this._ObjectName);
      this.Controls.Add(this._GeneralLabel);
      this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
      this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
      this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
      this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
      this.Name = "View3DPropertiesPage";
      this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
      this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
      this.Text = resources.GetString("$this.Text");
      ((System.ComponentModel.ISupportInitialize)(this._ObjectName)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
      this.ResumeLayout(false);

    }

    #endregion
  }
}
