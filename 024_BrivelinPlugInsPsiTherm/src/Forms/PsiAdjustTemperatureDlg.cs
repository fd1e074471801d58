/*
 * Lets the user set the factor Fx for a boundary and shows the resulting boundary temperature,
 * computed from the inside and outside climatic temperatures. The constructor clones the boundary
 * and psi detail properties, every handler edits only these clones, and BoundProps and
 * PsiDetailProps return them. OnLoad derives Fx from the stored boundary temperature, fills the
 * combo box from the table and selects the stored entry, then calls RefreshModel. The spinner, the
 * combo box, the reset button and the climatic button each change Fx or the temperatures and then
 * call RefreshModel. m_skipChangeEvents stops the handlers from reacting while code is setting
 * control values.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using Brivelin.CyGUI.Controls;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Properties;
using Infragistics.Win.Misc;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
  public class PsiAdjustTemperatureDlg : System.Windows.Forms.Form
  {
    #region ...
    public PsiAdjustTemperatureDlg()
    {
      // windwos form designer
      InitializeComponent();
    }

    /// <summary>
    /// Stores clones of both arguments; BoundProps and PsiDetailProps return these same clones.
    /// </summary>
    public PsiAdjustTemperatureDlg( BoundaryPropertries boundProps, PsiDetailProperties psiDetailProps )
    {
      InitializeComponent();

      m_boundChanges = boundProps.Clone() as BoundaryPropertries;
      m_psiDetailChanges = psiDetailProps.Clone() as PsiDetailProperties;
    }



    public PsiDetailProperties PsiDetailProps 
    {
      get { return this.m_psiDetailChanges; }
    }
    public BoundaryPropertries BoundProps
    {
      get { return this.m_boundChanges; }
    }
    #endregion ...

    /// <summary>
    /// Set while code assigns control values, so that the change handlers return early instead of
    /// feeding those values back into the model.
    /// </summary>
    private bool m_skipChangeEvents = false;
    private PsiDetailProperties m_psiDetailChanges;
    private BoundaryPropertries m_boundChanges;
    /// <summary>
    /// Copies of the table entries shown in the combo box, kept in combo order and rebuilt on each
    /// load.
    /// </summary>
    List<BoundaryFxEntry> m_fxList = new List<BoundaryFxEntry>();

    private void OnLoad( object sender, System.EventArgs e )
    {
      // The temperature fields are display only; their values come from RefreshModel.
      insideTextBox.Editable = false;
      outsideTextBox.Editable = false;
      deltaTemTextBox.Editable = false;
      bndTemTextBox.Editable = false;

      // For the din4108 type, the climatic temperatures are overwritten with fixed values before
      // Fx is derived.
      if( m_psiDetailChanges.CalcPsiDeltaTemType == ePsiThermTypeOfDeltaTemperature.din4108 )
      {
        m_psiDetailChanges.CalcClimaticInsideTemperature = 20.0;
        m_psiDetailChanges.CalcClimaticOutsideTemperature = -5.0;
      }
      double tInside = m_psiDetailChanges.CalcClimaticInsideTemperature;
      double tOutside = m_psiDetailChanges.CalcClimaticOutsideTemperature;
      double deltaTem = tInside - tOutside;
      double psiTem = m_boundChanges.Data.psiTemp;

      // Fx is derived from the stored boundary temperature. For example, inside 20, outside -5 and
      // psiTemp 12.5 give (20 - 12.5) / 25 = 0.3. Results above 1 become 1 and negative ones
      // become 0.01. With a difference of 0.01 or less, the stored FactorFx is kept and no
      // division takes place.
      if( Math.Abs( deltaTem ) > 0.01 )
      {
        double fx = ( tInside - psiTem ) / deltaTem;
        if( fx > 1.0 ) fx = 1.0;
        else if( fx < 0.0 ) fx = 0.01;
        m_boundChanges.FactorFx = fx;
      }

      int count = 0;
      m_fxList.Clear();
      this.list_type_of_sourface_temperature_combobox.Items.Clear();
      // Entries with Id -1 are left out. ComboIndex records each entry's position in the combo
      // box, which can differ from its position in PsiTherm.Boundary4108Table.Fxlist.
      foreach( BoundaryFxEntry boundFx in PsiTherm.Boundary4108Table.Fxlist )
      {
        if( boundFx.Id != -1 )
        {
          BoundaryFxEntry newBoundFx = new BoundaryFxEntry( boundFx );
          newBoundFx.ComboIndex = count;
          m_fxList.Add( newBoundFx );

          string sName = string.Format( Resources.BOUNDARY_ENTRY_FORMAT, boundFx.ShortName, boundFx.LongName );
          int index = this.list_type_of_sourface_temperature_combobox.Items.Add( sName );
          ++count;
        }
      }

      // Keeps OnSelChangeFaktor from overwriting FactorFx while the stored entry is selected;
      // RefreshModel clears the flag again in its finally block.
      m_skipChangeEvents = true;

      // Finds the entry whose combo position equals the stored FxIndex; without a match, the first
      // entry is selected.
      BoundaryFxEntry anItem = m_fxList.Find( this.ItemFinder );
      if( anItem != null )
        this.list_type_of_sourface_temperature_combobox.SelectedIndex = anItem.ComboIndex;
      else
        this.list_type_of_sourface_temperature_combobox.SelectedIndex = 0;

      // refresh dialog
      this.RefreshModel();
    }
    
    /// <summary>
    /// Inverse of the derivation in OnLoad: psiTemp = tInside - Fx * (tInside - tOutside), for
    /// example 20 - 0.3 * 25 = 12.5. The result is written back to Data.psiTemp. The flag stops the
    /// spinner's ValueChanged from re-entering OnFxChanged. Exceptions are discarded, and the
    /// finally block always clears the flag.
    /// </summary>
    private void RefreshModel()
    {
      m_skipChangeEvents = true;
      try
      {
        double tInside = m_psiDetailChanges.CalcClimaticInsideTemperature;
        double tOutside = m_psiDetailChanges.CalcClimaticOutsideTemperature;
        double deltaTem = tInside - tOutside;
        double psiTem = tInside - ( m_boundChanges.FactorFx * deltaTem );
        this.insideTextBox.Value = tInside;
        this.outsideTextBox.Value = tOutside;
        this.deltaTemTextBox.Value = deltaTem;
        this.spinner_delta_tem_variable_value.Value = m_boundChanges.FactorFx;
        this.bndTemTextBox.Value = psiTem;

        m_boundChanges.Data.psiTemp = psiTem;
      }
      catch(Exception )
      {
      }
      finally
      {
        m_skipChangeEvents = false;
      }
    }

    private void OnFxChanged(object sender, System.EventArgs e)
    {
      try
      {
        if( m_skipChangeEvents )
          return;

        // The designer caps the spinner at a MaxValue of 1.
        m_boundChanges.FactorFx = spinner_delta_tem_variable_value.Value;
        this.RefreshModel();
      }
      catch( Exception )
      {
      }
    }

    private void OnResetFxCoefficient( object sender, System.EventArgs e ) 
    {
      try
      {
        if( m_skipChangeEvents )
          return;

        // If the index actually changes, setting SelectedIndex to 0 fires OnSelChangeFaktor, which
        // replaces FactorFx with the first entry's Fx. The value 1.0 remains only when 0 was
        // already selected.
        m_boundChanges.FactorFx = 1.0;
        this.list_type_of_sourface_temperature_combobox.SelectedIndex = 0;
        this.RefreshModel();
      }
      catch( Exception )
      {
      }
    }

    private void OnOpenClimaticConditions(object sender, System.EventArgs e)
    {
      try
      {
        if( m_skipChangeEvents )
          return;

        // This is the same object as m_psiDetailChanges, so the copied temperatures go straight
        // into the dialog's working copy.
        PsiDetailProperties tmpPropsCopy = m_psiDetailChanges;
        // The using statement governs the following if, so the sub-dialog is disposed after its
        // values have been read.
        using( PsiClimaticConditions climConditions = new PsiClimaticConditions( tmpPropsCopy ) )

        if( climConditions.ShowDialog() == System.Windows.Forms.DialogResult.OK )
        {
          tmpPropsCopy.CalcClimaticInsideTemperature = climConditions.PsiDetailProps.CalcClimaticInsideTemperature;
          tmpPropsCopy.CalcClimaticOutsideTemperature = climConditions.PsiDetailProps.CalcClimaticOutsideTemperature;
          tmpPropsCopy.CalcPsiDeltaTemValue = climConditions.PsiDetailProps.CalcPsiDeltaTemValue;

          this.RefreshModel();
        }
      }
      catch( Exception )
      {
      }
    }

    private void OnSelChangeFaktor( object sender, System.EventArgs e )
    {
      try
      {
        if( m_skipChangeEvents )
          return;

        BoundaryFxEntry selBoundFx = m_fxList.Find( this.ItemFinderComboBox );
        if( selBoundFx != null )
        {
          // FxIndex holds the combo position, which ItemFinder matches on the next load.
          m_boundChanges.FxIndex = selBoundFx.ComboIndex;
          m_boundChanges.FactorFx = selBoundFx.Fx;
          this.RefreshModel();
        }
      }
      catch (Exception )
      {
      }
    }

    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
        if( components != null )
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }

    #region Vom Windows Form Designer generierter Code
    /// <summary>
    /// Besides layout, this wires Load to OnLoad and connects the spinner, the combo box and two
    /// buttons to their handlers.
    /// </summary>
    private void InitializeComponent()
    {
      
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiAdjustTemperatureDlg));
      Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
      this.button_ok = new Infragistics.Win.Misc.UltraButton();
      this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
      this.button_from_climatic = new Infragistics.Win.Misc.UltraButton();
      this.ultra_delta_tem_variable_value_label = new Infragistics.Win.Misc.UltraLabel();
      this.deltaTemTextBox = new Brivelin.CyGUI.Controls.NumericEditor();
      this.ultra_boundary_temperature_label = new Infragistics.Win.Misc.UltraLabel();
      this.insideTextBox = new Brivelin.CyGUI.Controls.NumericEditor();
      this.ultra_outside_temperature_label = new Infragistics.Win.Misc.UltraLabel();
      this.outsideTextBox = new Brivelin.CyGUI.Controls.NumericEditor();
      this.ultra_inside_temperature_label = new Infragistics.Win.Misc.UltraLabel();
      this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
      this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
      this.ultra_group_box_without_graphics = new Infragistics.Win.Misc.UltraGroupBox();
      this.button_set_factor_to_default = new Infragistics.Win.Misc.UltraButton();
      this.spinner_delta_tem_variable_value = new Brivelin.CyGUI.Controls.NumericEditor();
      this.ultra_factor_of_calulation_label = new Infragistics.Win.Misc.UltraLabel();
      this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
      this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
      this.bndTemTextBox = new Brivelin.CyGUI.Controls.NumericEditor();
      this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
      this.list_type_of_sourface_temperature_combobox = new System.Windows.Forms.ComboBox();
      this.button_cancel = new Infragistics.Win.Misc.UltraButton();
      ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
      this.ultraGroupBox1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.deltaTemTextBox)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.insideTextBox)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.outsideTextBox)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultra_group_box_without_graphics)).BeginInit();
      this.ultra_group_box_without_graphics.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.spinner_delta_tem_variable_value)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
      this.ultraGroupBox2.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.bndTemTextBox)).BeginInit();
      this.SuspendLayout();
      // 
      // button_ok
      // 
      this.button_ok.DialogResult = System.Windows.Forms.DialogResult.OK;
      resources.ApplyResources(this.button_ok, "button_ok");
      this.button_ok.Name = "button_ok";
      // 
      // ultraGroupBox1
      // 
      this.ultraGroupBox1.Controls.Add(this.button_from_climatic);
      this.ultraGroupBox1.Controls.Add(this.ultra_delta_tem_variable_value_label);
      this.ultraGroupBox1.Controls.Add(this.deltaTemTextBox);
      this.ultraGroupBox1.Controls.Add(this.ultra_boundary_temperature_label);
      this.ultraGroupBox1.Controls.Add(this.insideTextBox);
      this.ultraGroupBox1.Controls.Add(this.ultra_outside_temperature_label);
      this.ultraGroupBox1.Controls.Add(this.outsideTextBox);
      this.ultraGroupBox1.Controls.Add(this.ultra_inside_temperature_label);
      this.ultraGroupBox1.Controls.Add(this.ultraLabel2);
      this.ultraGroupBox1.Controls.Add(this.ultraLabel3);
      resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
      this.ultraGroupBox1.Name = "ultraGroupBox1";
      // 
      // button_from_climatic
      // 
      resources.ApplyResources(this.button_from_climatic, "button_from_climatic");
      appearance8.BackColor = System.Drawing.Color.Transparent;
      appearance8.BackColorDisabled = System.Drawing.Color.Transparent;
      this.button_from_climatic.Appearance = appearance8;
      this.button_from_climatic.Name = "button_from_climatic";
      this.button_from_climatic.Click += new System.EventHandler(this.OnOpenClimaticConditions);
      // 
      // ultra_delta_tem_variable_value_label
      // 
      resources.ApplyResources(appearance1, "appearance1");
      this.ultra_delta_tem_variable_value_label.Appearance = appearance1;
      resources.ApplyResources(this.ultra_delta_tem_variable_value_label, "ultra_delta_tem_variable_value_label");
      this.ultra_delta_tem_variable_value_label.Name = "ultra_delta_tem_variable_value_label";
      // 
      // deltaTemTextBox
      // 
      this.deltaTemTextBox.BackColor = System.Drawing.Color.Transparent;
      this.deltaTemTextBox.DecimalPlaces = 3;
      resources.ApplyResources(this.deltaTemTextBox, "deltaTemTextBox");
      this.deltaTemTextBox.LabelWidth = 40;
      this.deltaTemTextBox.MaxValue = 10000;
      this.deltaTemTextBox.MinValue = -10000;
      this.deltaTemTextBox.Name = "deltaTemTextBox";
      this.deltaTemTextBox.Value = 1;
      // 
      // ultra_boundary_temperature_label
      // 
      resources.ApplyResources(appearance2, "appearance2");
      this.ultra_boundary_temperature_label.Appearance = appearance2;
      resources.ApplyResources(this.ultra_boundary_temperature_label, "ultra_boundary_temperature_label");
      this.ultra_boundary_temperature_label.Name = "ultra_boundary_temperature_label";
      // 
      // insideTextBox
      // 
      this.insideTextBox.BackColor = System.Drawing.Color.Transparent;
      this.insideTextBox.DecimalPlaces = 3;
      resources.ApplyResources(this.insideTextBox, "insideTextBox");
      this.insideTextBox.LabelWidth = 40;
      this.insideTextBox.MaxValue = 10000;
      this.insideTextBox.MinValue = -10000;
      this.insideTextBox.Name = "insideTextBox";
      this.insideTextBox.Value = 1;
      // 
      // ultra_outside_temperature_label
      // 
      resources.ApplyResources(appearance3, "appearance3");
      this.ultra_outside_temperature_label.Appearance = appearance3;
      resources.ApplyResources(this.ultra_outside_temperature_label, "ultra_outside_temperature_label");
      this.ultra_outside_temperature_label.Name = "ultra_outside_temperature_label";
      // 
      // outsideTextBox
      // 
      this.outsideTextBox.BackColor = System.Drawing.Color.Transparent;
      this.outsideTextBox.DecimalPlaces = 3;
      resources.ApplyResources(this.outsideTextBox, "outsideTextBox");
      this.outsideTextBox.LabelWidth = 40;
      this.outsideTextBox.MaxValue = 10000;
      this.outsideTextBox.MinValue = -10000;
      this.outsideTextBox.Name = "outsideTextBox";
      this.outsideTextBox.Value = 1;
      // 
      // ultra_inside_temperature_label
      // 
      resources.ApplyResources(appearance4, "appearance4");
      this.ultra_inside_temperature_label.Appearance = appearance4;
      resources.ApplyResources(this.ultra_inside_temperature_label, "ultra_inside_temperature_label");
      this.ultra_inside_temperature_label.Name = "ultra_inside_temperature_label";
      // 
      // ultraLabel2
      // 
      resources.ApplyResources(appearance9, "appearance9");
      this.ultraLabel2.Appearance = appearance9;
      resources.ApplyResources(this.ultraLabel2, "ultraLabel2");
      this.ultraLabel2.Name = "ultraLabel2";
      // 
      // ultraLabel3
      // 
      resources.ApplyResources(appearance10, "appearance10");
      this.ultraLabel3.Appearance = appearance10;
      resources.ApplyResources(this.ultraLabel3, "ultraLabel3");
      this.ultraLabel3.Name = "ultraLabel3";
      // 
      // ultra_group_box_without_graphics
      // 
      this.ultra_group_box_without_graphics.Controls.Add(this.list_type_of_sourface_temperature_combobox);
      this.ultra_group_box_without_graphics.Controls.Add(this.button_set_factor_to_default);
      this.ultra_group_box_without_graphics.Controls.Add(this.spinner_delta_tem_variable_value);
      this.ultra_group_box_without_graphics.Controls.Add(this.ultra_factor_of_calulation_label);
      resources.ApplyResources(this.ultra_group_box_without_graphics, "ultra_group_box_without_graphics");
      this.ultra_group_box_without_graphics.Name = "ultra_group_box_without_graphics";
      // 
      // button_set_factor_to_default
      // 
      resources.ApplyResources(this.button_set_factor_to_default, "button_set_factor_to_default");
      this.button_set_factor_to_default.Name = "button_set_factor_to_default";
      this.button_set_factor_to_default.Click += new System.EventHandler(this.OnResetFxCoefficient);
      // 
      // spinner_delta_tem_variable_value
      // 
      this.spinner_delta_tem_variable_value.BackColor = System.Drawing.Color.Transparent;
      this.spinner_delta_tem_variable_value.DecimalPlaces = 3;
      this.spinner_delta_tem_variable_value.LabelWidth = 40;
      resources.ApplyResources(this.spinner_delta_tem_variable_value, "spinner_delta_tem_variable_value");
      this.spinner_delta_tem_variable_value.MaxValue = 1;
      this.spinner_delta_tem_variable_value.Name = "spinner_delta_tem_variable_value";
      this.spinner_delta_tem_variable_value.Value = 1;
      this.spinner_delta_tem_variable_value.ValueChanged += new System.EventHandler(this.OnFxChanged);
      // 
      // ultra_factor_of_calulation_label
      // 
      resources.ApplyResources(appearance5, "appearance5");
      this.ultra_factor_of_calulation_label.Appearance = appearance5;
      resources.ApplyResources(this.ultra_factor_of_calulation_label, "ultra_factor_of_calulation_label");
      this.ultra_factor_of_calulation_label.Name = "ultra_factor_of_calulation_label";
      // 
      // ultraGroupBox2
      // 
      this.ultraGroupBox2.Controls.Add(this.ultraLabel1);
      this.ultraGroupBox2.Controls.Add(this.bndTemTextBox);
      this.ultraGroupBox2.Controls.Add(this.ultraLabel8);
      resources.ApplyResources(this.ultraGroupBox2, "ultraGroupBox2");
      this.ultraGroupBox2.Name = "ultraGroupBox2";
      // 
      // ultraLabel1
      // 
      resources.ApplyResources(appearance6, "appearance6");
      this.ultraLabel1.Appearance = appearance6;
      resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
      this.ultraLabel1.Name = "ultraLabel1";
      // 
      // bndTemTextBox
      // 
      this.bndTemTextBox.BackColor = System.Drawing.Color.Transparent;
      this.bndTemTextBox.DecimalPlaces = 3;
      resources.ApplyResources(this.bndTemTextBox, "bndTemTextBox");
      this.bndTemTextBox.LabelWidth = 40;
      this.bndTemTextBox.MaxValue = 10000;
      this.bndTemTextBox.MinValue = -10000;
      this.bndTemTextBox.Name = "bndTemTextBox";
      this.bndTemTextBox.Value = 1;
      // 
      // ultraLabel8
      // 
      resources.ApplyResources(appearance7, "appearance7");
      this.ultraLabel8.Appearance = appearance7;
      resources.ApplyResources(this.ultraLabel8, "ultraLabel8");
      this.ultraLabel8.Name = "ultraLabel8";
      // 
      // list_type_of_sourface_temperature_combobox
      // 
      this.list_type_of_sourface_temperature_combobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.list_type_of_sourface_temperature_combobox.FormattingEnabled = true;
      resources.ApplyResources(this.list_type_of_sourface_temperature_combobox, "list_type_of_sourface_temperature_combobox");
      this.list_type_of_sourface_temperature_combobox.Name = "list_type_of_sourface_temperature_combobox";
      this.list_type_of_sourface_temperature_combobox.SelectedIndexChanged += new System.EventHandler(this.OnSelChangeFaktor);
      // 
      // button_cancel
      // 
      this.button_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      resources.ApplyResources(this.button_cancel, "button_cancel");
      this.button_cancel.Name = "button_cancel";
      // 
      // PsiAdjustTemperatureDlg
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.button_cancel);
      this.Controls.Add(this.ultraGroupBox2);
      this.Controls.Add(this.ultra_group_box_without_graphics);
      this.Controls.Add(this.ultraGroupBox1);
      this.Controls.Add(this.button_ok);
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "PsiAdjustTemperatureDlg";
      this.ShowIcon = false;
      this.Load += new System.EventHandler(this.OnLoad);
      ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
      this.ultraGroupBox1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.deltaTemTextBox)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.insideTextBox)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.outsideTextBox)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultra_group_box_without_graphics)).EndInit();
      this.ultra_group_box_without_graphics.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.spinner_delta_tem_variable_value)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
      this.ultraGroupBox2.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.bndTemTextBox)).EndInit();
      this.ResumeLayout(false);

    }
    #endregion Vom Windows Form Designer generierter Code

    private IContainer components;
    private Infragistics.Win.Misc.UltraButton button_ok;
    private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
    private Brivelin.CyGUI.Controls.NumericEditor outsideTextBox;
    private Infragistics.Win.Misc.UltraLabel ultra_boundary_temperature_label;
    private Brivelin.CyGUI.Controls.NumericEditor insideTextBox;
    private Infragistics.Win.Misc.UltraLabel ultra_outside_temperature_label;
    private Brivelin.CyGUI.Controls.NumericEditor deltaTemTextBox;
    private Infragistics.Win.Misc.UltraLabel ultra_inside_temperature_label;
    private Infragistics.Win.Misc.UltraLabel ultraLabel2;
    private Infragistics.Win.Misc.UltraLabel ultraLabel3;
    private Infragistics.Win.Misc.UltraGroupBox ultra_group_box_without_graphics;
    private Infragistics.Win.Misc.UltraButton button_set_factor_to_default;
    private Brivelin.CyGUI.Controls.NumericEditor spinner_delta_tem_variable_value;
    private Infragistics.Win.Misc.UltraLabel ultra_factor_of_calulation_label;
    private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
    private Infragistics.Win.Misc.UltraLabel ultraLabel1;
    private Brivelin.CyGUI.Controls.NumericEditor bndTemTextBox;
    private Infragistics.Win.Misc.UltraLabel ultraLabel8;
    private Infragistics.Win.Misc.UltraButton button_from_climatic;
    private Infragistics.Win.Misc.UltraLabel ultra_delta_tem_variable_value_label;
    /// <summary>
    /// Its item positions equal the ComboIndex values of the m_fxList entries.
    /// </summary>
    private System.Windows.Forms.ComboBox list_type_of_sourface_temperature_combobox;
    private Infragistics.Win.Misc.UltraButton button_cancel;

    #region Search Predicates
    /// <summary>
    /// List.Find predicate for the entry recorded as selected in the boundary properties.
    /// </summary>
    bool ItemFinder( BoundaryFxEntry boundFx )
    {
      return boundFx.ComboIndex == m_boundChanges.FxIndex;
    }

    /// <summary>
    /// List.Find predicate for the entry currently selected in the combo box.
    /// </summary>
    bool ItemFinderComboBox(BoundaryFxEntry boundFx)
    {
      return boundFx.ComboIndex == this.list_type_of_sourface_temperature_combobox.SelectedIndex;
    }
    #endregion


  }
}
