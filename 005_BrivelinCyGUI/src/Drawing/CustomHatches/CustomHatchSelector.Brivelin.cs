/*
 * Builds the selector's designer layout and frees its resources: InitializeComponent creates the
 * labels, dropdown buttons, popup containers and preview box from resources and wires their
 * handlers, and Dispose releases them.
 */
using System;
using System.Windows.Forms;
using System.Resources;
using System.ComponentModel;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
  public partial class CustomHatchSelector : UserControl, ISupportInitialize
  {
    private System.ComponentModel.IContainer components;

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (components != null)
        {
          components.Dispose();
        }
        // The tree and history list are created in the constructor outside the components
        // container, so they have to be disposed here explicitly.
        if (m_expTreeView != null)
          m_expTreeView.Dispose();
        if (m_historyListBox != null)
          m_historyListBox.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Component Designer generated code

    private UltraLabel textName, labName;
    private UltraDropDownButton btnClickHistory, btnClickExpand;
    private UltraButton btnClickFormat;
    private UltraPopupControlContainer popExpTree;
    private UltraPopupControlContainer popHistory;
    private UltraPictureBox pictPreview;


    /// <summary>
    /// Both popup containers are added to components, so components.Dispose releases them; their
    /// popup controls are attached afterwards in the constructor.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new Container();
      ComponentResourceManager appInfra = new ComponentResourceManager(typeof(CustomHatchSelector));
      Infragistics.Win.Appearance textNameAppearance = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance labNameAppearance = new Infragistics.Win.Appearance();

      this.textName = new UltraLabel();
      this.labName = new UltraLabel();
      this.btnClickExpand = new UltraDropDownButton();
      this.btnClickHistory = new UltraDropDownButton();
      this.btnClickFormat = new UltraButton();
      this.popExpTree = new UltraPopupControlContainer(this.components);
      this.popHistory = new UltraPopupControlContainer(this.components);
      this.pictPreview = new UltraPictureBox();
      this.SuspendLayout();

      appInfra.ApplyResources(textName, "textName");
      appInfra.ApplyResources(textNameAppearance, "textNameAppearance");
      appInfra.ApplyResources(textNameAppearance.FontData, "textNameAppearance.FontData");
      textNameAppearance.ForceApplyResources = "Font";
      textName.Appearance = textNameAppearance;
      textName.Name = "textName";

      appInfra.ApplyResources(labNameAppearance, "labNameAppearance");
      appInfra.ApplyResources(labNameAppearance.FontData, "labNameAppearance.FontData");
      labNameAppearance.ForceApplyResources = "Font";
      labName.Appearance = labNameAppearance;
      appInfra.ApplyResources(labName, "labName");
      labName.Name = "labName";

      appInfra.ApplyResources(btnClickExpand, "btnClickExpand");
      btnClickExpand.Name = "btnClickExpand";
      this.btnClickExpand.Style = SplitButtonDisplayStyle.DropDownButtonOnly;

      appInfra.ApplyResources(btnClickHistory, "btnClickHistory");
      btnClickHistory.Name = "btnClickHistory";
      this.btnClickHistory.Style = SplitButtonDisplayStyle.DropDownButtonOnly;

      appInfra.ApplyResources(btnClickFormat, "btnClickFormat");
      btnClickFormat.Name = "btnClickFormat";
      this.btnClickFormat.Click += new System.EventHandler(this.UCustomHatchButton_Click);

      this.popExpTree.Opened += new System.EventHandler(this.HandleExpTreeOpened);
      this.popExpTree.Opening += new System.ComponentModel.CancelEventHandler(this.HandleExpandTreeResize);

      appInfra.ApplyResources(pictPreview, "pictPreview");
      this.pictPreview.BackColor = System.Drawing.SystemColors.Window;
      this.pictPreview.BorderShadowColor = System.Drawing.Color.Empty;
      this.pictPreview.Name = "pictPreview";

      appInfra.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.pictPreview);
      this.Controls.Add(this.textName);
      this.Controls.Add(this.labName);
      this.Controls.Add(this.btnClickExpand);
      this.Controls.Add(this.btnClickHistory);
      this.Controls.Add(this.btnClickFormat);
      this.Name = "CustomHatchSelector";
      this.Load += new System.EventHandler(this.CustomHatchSelector_Load);
      this.ResumeLayout(false);
    }

    #endregion
  } // End of class 'CustomHatchSelector'
} // End of namespace 'Brivelin.CyGUI.Drawing.CustomHatches'
