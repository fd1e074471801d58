/*
 * Lets the user assign an entry from the active 3D detail's U-value table to an area, and add,
 * edit or remove entries in that table. The area's settings come from the page's base Data, cast
 * to UValueAreaProperties. The table is looked up again from the active detail element every time
 * it is needed. UpdateDialogData(false) rebuilds the combo box, area field, colour swatch and
 * U-value label from these two sources. Each button handler changes the table or the stored
 * TableIndex and then calls UpdateDialogData(false). The updatingDialogData flag keeps SelectItem
 * from writing back while the combo is being refilled.
 */
using System;
using System.Diagnostics;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabControl;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Infragistics.Win.Misc;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue;
using A;
namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Pages
{
  public class UValueAreaPage : CyUserDialogPage
  {

    public UValueAreaPage()
    {
      this.InitializeComponent();
    }
    /// <summary>
    /// Yields null when no detail element is active, and every caller returns early in that case.
    /// </summary>
    private PsiDetail3DProperties DetailProps
    {
      get
      {
        PsiDetail3DElement Detail = PsiTherm3D.GetActivePsiDetail3DElement();
        return Detail == null ? null : Detail.DetailProps;
      }
    }
    /// <summary>
    /// With false the model is pushed into the controls. With true the controls are left as they
    /// are, and only the enabled states and the U-value label are refreshed. The result flags tell
    /// the caller which of the two happened.
    /// </summary>
    protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
    {
      try
      {
        // Refilling the combo below raises SelectedIndexChanged. A nested call made while the flag
        // is set does no work.
        if (this.updatingDialogData)
          return Brivelin.CyGUI.Base.UpdateDialogDataResult.Updated;
        UValueAreaProperties UAProps = base.Data as UValueAreaProperties;
        if (UAProps == null)
          return UpdateDialogDataResult.NotUpdated;
        PsiDetail3DProperties detailProps = this.DetailProps;
        if (detailProps == null)
          return UpdateDialogDataResult.NotUpdated;
        UpdateDialogDataResult Answer = UpdateDialogDataResult.Updated;
        if (!updateDialogData)
        {
          this.updatingDialogData = true;
          // The combo is rebuilt in table order, so combo index N is always table entry N, and
          // SelectItem depends on that.
          this.cboMaterials.Items.Clear();
          foreach (UValueItem Item in detailProps.UValueTable)
            this.cboMaterials.Items.Add(Item.Name);

          this.isedArea.Value = UAProps.Area;
          int idx = UAProps.TableIndex;
          // An index out of range, such as -1 after the last entry was removed, leaves the combo
          // unselected and the swatch colour unchanged.
          if (idx >= 0 && idx < detailProps.UValueTable.Count)
          {
            this.cboMaterials.SelectedIndex = idx;
            this.ulabColor.Appearance.BackColor = detailProps.UValueTable[idx].TheColor;
          }
          Answer = Brivelin.CyGUI.Base.UpdateDialogDataResult.Updated | Brivelin.CyGUI.Base.UpdateDialogDataResult.SettingDialogValuesItemSelection;
        }
        else
          Answer = Brivelin.CyGUI.Base.UpdateDialogDataResult.ProcessingUserInput;
        // The Add button is left enabled so that an empty table can get its first entry.
        bool Enabled = (this.cboMaterials.Items.Count > 0);
        this.cboMaterials.Enabled = Enabled;
        this.ulabMaterial.Enabled = Enabled;
        this.ulabArea.Enabled = Enabled;
        this.ulabThickness.Enabled = Enabled;
        this.ulabColor.Enabled = Enabled;
        this.ubtnEdit.Enabled = Enabled;
        this.ubtnRemove.Enabled = Enabled;
        if (Enabled == false)
          this.labU.Text = CLL.L(48312);
        else
          this.ShowArea();
        // Reset here and in the catch block rather than in a finally block, so a re-entrant call
        // that returns early does not clear the flag of the outer call.
        this.updatingDialogData = false;
        return Answer;
      }
      catch (Exception ex)
      {
        this.updatingDialogData = false;
        Logging.Log(this, ex.StackTrace, LoggingType.Exception);
        return UpdateDialogDataResult.Updated;
      }
    }
    /// <summary>
    /// Shows the Value of the entry at TableIndex rounded to three places, so 0.28765 becomes
    /// "0.288" in the current culture's format. A missing entry shows the text from CLL.L(48312).
    /// </summary>
    private void ShowArea()
    {
      UValueAreaProperties UAProps = base.Data as UValueAreaProperties;
      if (UAProps == null)
        return;
      PsiDetail3DProperties detailProps = this.DetailProps;
      if (detailProps == null)
        return;
      if (detailProps.UValueTable.GetItem(UAProps.TableIndex) != null)
      {
        string Str = Convert.ToString(Math.Round(detailProps.UValueTable.GetItem(UAProps.TableIndex).Value, 3));
        this.labU.Text = Str;
      }
      else
        this.labU.Text = CLL.L(48312);
    }
    /// <summary>
    /// Seeds the dialog with a white item of value 999.0. On OK the edited data is appended only
    /// when FindRedundantItem finds no matching entry. The second search then points TableIndex at
    /// either the existing match or the new item. Any exception is swallowed.
    /// </summary>
    private void Add(object sender, EventArgs e)
    {
      try
      {
        PsiDetail3DProperties DetailProps = this.DetailProps;
        if (DetailProps == null)
          return;
        UValueAreaProperties UAProps = base.Data as UValueAreaProperties;
        if (UAProps == null)
          return;
        UValueItem UItem = new UValueItem();
        UItem.Name = ResourceHelper.GetString(CLL.L(23767));
        UItem.TheColor = Color.White;
        UItem.Value = 999.0;
        UValueDlg Dlg = new UValueDlg(UItem);
        Dlg.Name = ResourceHelper.GetString(CLL.L(23792));
        if (Dlg.ShowDialog() == DialogResult.OK)
        {
          if (DetailProps != null)
          {
            if (DetailProps.UValueTable.FindRedundantItem(Dlg.UData) < 0)
              DetailProps.UValueTable.Add(new UValueItem(Dlg.UData));
            UAProps.TableIndex = DetailProps.UValueTable.FindRedundantItem(Dlg.UData);
          }
          this.UpdateDialogData(false);
        }
      }
      catch { }
    }
    /// <summary>
    /// Copies the dialog's data into the item returned for TableIndex, then refills the page, which
    /// also updates the swatch and the label.
    /// </summary>
    private void Edit(object sender, EventArgs e)
    {
      try
      {
        PsiDetail3DProperties DetailProps = this.DetailProps;
        if (DetailProps == null)
          return;
        UValueAreaProperties UAProps = base.Data as UValueAreaProperties;
        if (UAProps == null)
          return;
        UValueItem Item = DetailProps.UValueTable.GetItem(UAProps.TableIndex);
        if (Item == null)
          return;
        UValueDlg Dlg = new UValueDlg(Item);
        Dlg.Name = ResourceHelper.GetString(CLL.L(20704));
        if (Dlg.ShowDialog() == DialogResult.OK)
        {
          Item.CopyValuesFrom(Dlg.UData);
          this.UpdateDialogData(false);
        }
      }
      catch { }
    }
    /// <summary>
    /// Removes the table entry at the combo's selected position, then clamps TableIndex to the last
    /// valid index. For example, with 3 entries and TableIndex 2, a removal leaves 2 entries and
    /// TableIndex becomes 1. Removing the only entry gives -1.
    /// </summary>
    private void Remove(object sender, EventArgs e)
    {
      try
      {
        PsiDetail3DProperties detailProps = this.DetailProps;
        if (detailProps == null)
          return;
        UValueAreaProperties UAProps = base.Data as UValueAreaProperties;
        if (UAProps == null)
          return;
        if (cboMaterials.SelectedIndex < 0)
          return;
        // Any answer other than Yes leaves the table untouched.
        if (MessageBox.Show(ResourceHelper.GetString(CLL.L(20546)), ResourceHelper.GetString(CLL.L(20577)), MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
          return;

        int LastIdx = cboMaterials.SelectedIndex;
        detailProps.UValueTable.RemoveAt(LastIdx);
        UAProps.TableIndex = Math.Min(UAProps.TableIndex, detailProps.UValueTable.Count - 1);

        this.UpdateDialogData(false);
      }
      catch { }
    }
    /// <summary>
    /// Stores the chosen combo position as TableIndex, then refills the page to show its colour and
    /// value. Events raised during a refill are ignored by the flag check.
    /// </summary>
    private void SelectItem(object sender, EventArgs e)
    {
      try
      {
        if (this.updatingDialogData)
          return;
        UValueAreaProperties UAProps = base.Data as UValueAreaProperties;
        if (UAProps == null)
          return;
        PsiDetail3DProperties detailProps = this.DetailProps;
        if (detailProps == null)
          return;
        if (detailProps.UValueTable.Count > 0)
        {
          UAProps.TableIndex = this.cboMaterials.SelectedIndex;
          this.UpdateDialogData(false);
        }
      }
      catch { }
    }
    private void UServerSelected(object sender, EventArgs e)
    {
    }
    protected override void Dispose(bool disposing)
    {
      if (disposing && (this.components != null))
        this.components.Dispose();

      base.Dispose(disposing);
    }
    private IContainer components;

    #region InitializeComponent

    /// <summary>
    /// Texts, fonts and positions are applied from the resources. The area editor is read-only,
    /// capped at 10000 and starts at 1. The combo and button events are wired here.
    /// </summary>
    private void InitializeComponent()
    {
      Infragistics.Win.Appearance ulabMaterial_Appearance = new Infragistics.Win.Appearance();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UValueAreaPage));
      Infragistics.Win.Appearance ulabColor_Appearance = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance ulabThickness_Appearance = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance ulabArea_Appearance = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance ulabU_Appearance = new Infragistics.Win.Appearance();
      this.ulabMaterial = new Infragistics.Win.Misc.UltraLabel();
      this.UltraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
      this.cboMaterials = new System.Windows.Forms.ComboBox();
      this.ubtnRemove = new Infragistics.Win.Misc.UltraButton();
      this.ubtnEdit = new Infragistics.Win.Misc.UltraButton();
      this.ubtnAdd = new Infragistics.Win.Misc.UltraButton();
      this.ulabColor = new Infragistics.Win.Misc.UltraLabel();
      this.ulabThickness = new Infragistics.Win.Misc.UltraLabel();
      this.ulabArea = new Infragistics.Win.Misc.UltraLabel();
      this.ultraGroupBox3 = new Infragistics.Win.Misc.UltraGroupBox();
      this.isedArea = new Brivelin.CyGUI.Controls.NumericEditor();
      this.ulabU = new Infragistics.Win.Misc.UltraLabel();
      this.labU = new System.Windows.Forms.Label();
      this.label1 = new System.Windows.Forms.Label();
      ((System.ComponentModel.ISupportInitialize)(this.UltraGroupBox1)).BeginInit();
      this.UltraGroupBox1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).BeginInit();
      this.ultraGroupBox3.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.isedArea)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
      this.SuspendLayout();
      // 
      // ulabMaterial
      // 
      resources.ApplyResources(ulabMaterial_Appearance, "cLL4");
      resources.ApplyResources(ulabMaterial_Appearance.FontData, "cLL5");
      ulabMaterial_Appearance.ForceApplyResources = "cLL8";
      this.ulabMaterial.Appearance = ulabMaterial_Appearance;
      resources.ApplyResources(this.ulabMaterial, "ulabMaterial");
      this.ulabMaterial.Name = "ulabMaterial";
      // 
      // UltraGroupBox1
      // 
      this.UltraGroupBox1.Controls.Add(this.label1);
      this.UltraGroupBox1.Controls.Add(this.cboMaterials);
      this.UltraGroupBox1.Controls.Add(this.labU);
      this.UltraGroupBox1.Controls.Add(this.ubtnRemove);
      this.UltraGroupBox1.Controls.Add(this.ubtnEdit);
      this.UltraGroupBox1.Controls.Add(this.ubtnAdd);
      this.UltraGroupBox1.Controls.Add(this.ulabColor);
      this.UltraGroupBox1.Controls.Add(this.ulabThickness);
      this.UltraGroupBox1.Controls.Add(this.ulabArea);
      this.UltraGroupBox1.Controls.Add(this.ulabMaterial);
      resources.ApplyResources(this.UltraGroupBox1, "UltraGroupBox1");
      this.UltraGroupBox1.Name = "UltraGroupBox1";
      // 
      // cboMaterials
      // 
      this.cboMaterials.FormattingEnabled = true;
      resources.ApplyResources(this.cboMaterials, "cboMaterials");
      this.cboMaterials.Name = "cboMaterials";
      this.cboMaterials.SelectedIndexChanged += new System.EventHandler(this.SelectItem);
      this.cboMaterials.SelectedValueChanged += new System.EventHandler(this.UServerSelected);
      // 
      // ubtnRemove
      // 
      resources.ApplyResources(this.ubtnRemove, "ubtnRemove");
      this.ubtnRemove.Name = "ubtnRemove";
      this.ubtnRemove.Click += new System.EventHandler(this.Remove);
      // 
      // ubtnEdit
      // 
      resources.ApplyResources(this.ubtnEdit, "ubtnEdit");
      this.ubtnEdit.Name = "ubtnEdit";
      this.ubtnEdit.Click += new System.EventHandler(this.Edit);
      // 
      // ubtnAdd
      // 
      resources.ApplyResources(this.ubtnAdd, "ubtnAdd");
      this.ubtnAdd.Name = "ubtnAdd";
      this.ubtnAdd.Click += new System.EventHandler(this.Add);
      // 
      // ulabColor
      // 
      ulabColor_Appearance.BackColor = System.Drawing.Color.White;
      resources.ApplyResources(ulabColor_Appearance.FontData, "cLL9");
      resources.ApplyResources(ulabColor_Appearance, "cLL6");
      ulabColor_Appearance.ForceApplyResources = "cLL8";
      this.ulabColor.Appearance = ulabColor_Appearance;
      resources.ApplyResources(this.ulabColor, "ulabColor");
      this.ulabColor.Name = "ulabColor";
      // 
      // ulabThickness
      // 
      resources.ApplyResources(ulabThickness_Appearance, "cLL10");
      resources.ApplyResources(ulabThickness_Appearance.FontData, "cLL11");
      ulabThickness_Appearance.ForceApplyResources = "cLL8";
      this.ulabThickness.Appearance = ulabThickness_Appearance;
      resources.ApplyResources(this.ulabThickness, "ulabThickness");
      this.ulabThickness.Name = "ulabThickness";
      // 
      // ulabArea
      // 
      resources.ApplyResources(ulabArea_Appearance, "cLL0");
      resources.ApplyResources(ulabArea_Appearance.FontData, "cLL1");
      ulabArea_Appearance.ForceApplyResources = "cLL8";
      this.ulabArea.Appearance = ulabArea_Appearance;
      resources.ApplyResources(this.ulabArea, "ulabArea");
      this.ulabArea.Name = "ulabArea";
      // 
      // ultraGroupBox3
      // 
      this.ultraGroupBox3.Controls.Add(this.isedArea);
      this.ultraGroupBox3.Controls.Add(this.ulabU);
      resources.ApplyResources(this.ultraGroupBox3, "ultraGroupBox3");
      this.ultraGroupBox3.Name = "ultraGroupBox3";
      // 
      // isedArea
      // 
      this.isedArea.BackColor = System.Drawing.Color.Transparent;
      this.isedArea.Editable = false;
      resources.ApplyResources(this.isedArea, "isedArea");
      this.isedArea.LabelWidth = 55;
      this.isedArea.MaxValue = 10000D;
      this.isedArea.Name = "isedArea";
      this.isedArea.Value = ((double)(1));
      this.isedArea.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Area;
      // 
      // ulabU
      // 
      resources.ApplyResources(ulabU_Appearance, "cLL12");
      resources.ApplyResources(ulabU_Appearance.FontData, "cLL13");
      ulabU_Appearance.ForceApplyResources = "cLL8";
      this.ulabU.Appearance = ulabU_Appearance;
      resources.ApplyResources(this.ulabU, "ulabU");
      this.ulabU.Name = "ulabU";
      // 
      // labU
      // 
      this.labU.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      resources.ApplyResources(this.labU, "labU");
      this.labU.Name = "labU";
      // 
      // label1
      // 
      resources.ApplyResources(this.label1, "label1");
      this.label1.Name = "label1";
      // 
      // UValueAreaPage
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.ultraGroupBox3);
      this.Controls.Add(this.UltraGroupBox1);
      this.Name = "cLL14";
      ((System.ComponentModel.ISupportInitialize)(this.UltraGroupBox1)).EndInit();
      this.UltraGroupBox1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).EndInit();
      this.ultraGroupBox3.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.isedArea)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
      this.ResumeLayout(false);

    }

    private Infragistics.Win.Misc.UltraLabel ulabMaterial;

    private Infragistics.Win.Misc.UltraGroupBox UltraGroupBox1;
    private Infragistics.Win.Misc.UltraLabel ulabThickness;
    private Infragistics.Win.Misc.UltraLabel ulabArea;
    private Infragistics.Win.Misc.UltraLabel ulabColor;
    private Infragistics.Win.Misc.UltraButton ubtnAdd;
    private Infragistics.Win.Misc.UltraButton ubtnEdit;
    private Infragistics.Win.Misc.UltraButton ubtnRemove;
    private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox3;
    private Infragistics.Win.Misc.UltraLabel ulabU;
    private CyGUI.Controls.NumericEditor isedArea;
    private ComboBox cboMaterials;
    private Label labU;
    private Label label1;
		#endregion
  }
}
