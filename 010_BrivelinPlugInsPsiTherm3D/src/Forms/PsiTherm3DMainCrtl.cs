/*
 * Hosts a panel of Infragistics controls that edits the settings of the active PsiDetail 3D
 * element and, in perspective or section views whose foil carries plot data, the 2D plot settings.
 * SetPsiDetailPropertiesReference stores the property objects and the view, then
 * UpdateDialogData(false) fills the controls from them. Control change handlers call
 * UpdateDialogData(true) to copy control values back into those objects. The
 * m_SkipUpDateDialogData flag stays set during either copy, so change events raised by
 * programmatic control updates return early instead of recursing. Many handlers bracket the copy
 * with an eClick event before and a completion code after, and calculation changes first ask for
 * confirmation when the active element already holds computed heat flows.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Printing;
using System.Drawing.Drawing2D;

using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;

using DraraLio;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Base;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;


namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
  /// <summary>
  /// A UserControl for all PsiDetail application-specific settings and functions.
  /// </summary>
  public class PsiTherm3DMainCrtl : UserControl
  {
    //---------------------------------------------------
    public event PsiTherm3DEvents.OnChangeDrawingPropertiesEventHandler OnChangeDrawingProperties;

    /// <summary>
    /// Raised for calculation changes and for print, iso-distance and geometry requests. The
    /// PsiEventArgs description gives the phase: eClick before the properties are written, a
    /// completion code after.
    /// </summary>
    public event PsiTherm3DEvents.OnChangeCalculatePropertiesEventHandler OnChangeCalculateProperties;


    //---------------------------------------------------
    private object m_PsiDetailProps;
    /// <summary>
    /// Set only by SetPsiDetailPropertiesReference, and only for a perspective or section view
    /// whose foil carries plot data. When non-null, the rendering controls edit these plot settings
    /// instead of the PsiDetail ones.
    /// </summary>
    private object m_Plot2DViewProps;
    /// <summary>
    /// The view passed to SetPsiDetailPropertiesReference. When it is null,
    /// YNConfModifyPsi3DElement skips its question and returns true.
    /// </summary>
    private IView m_TheView;
    /// <summary>
    /// Reentrancy guard that is true while UpdateDialogData copies between controls and properties.
    /// Change handlers fired by those programmatic assignments test it and return early, and
    /// OnLeave and UpdateView test it as well.
    /// </summary>
    private bool m_SkipUpDateDialogData;


    #region Designer Stuff
    private System.ComponentModel.IContainer components;
    private UltraLabel ultraLabel1;
    private UltraLabel ultraLabel2;
    private UltraLabel ultraLabel3;
    private UltraLabel ultraLabel4;
    private UltraLabel ultraLabel5;
    private UltraPanel ultraPanel1;
    private UltraExpandableGroupBox ultraExpandableGroupBoxPSI_INFO;
    private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanelPSI_INFO;
    private UltraTextEditor uteInfoGeneName1;
    private UltraTextEditor uteInfomGeneNumber;
    private UltraLabel ultraLabel7;
    private UltraLabel ultraLabel8;
    private UltraExpandableGroupBox ultraExpandableGroupBoxPSI_REMARKS;
    private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanelREMARKS;
    private UltraTextEditor uteDrawingRemark4;
    private UltraTextEditor uteDrawingRemark3;
    private UltraTextEditor uteDrawingRemark2;
    private UltraTextEditor uteDrawingRemark;
    private UltraExpandableGroupBox ultraExpandableGroupBoxPSI_CALCULATE;
    private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanelPSI_CALCULATE;
    private UltraButton ultraButtonCalcExOptions;
    private UltraGroupBox ultraGroupBoxCalc;
    /// <summary>
    /// Two-item calculation type option set: index 1 selects fValue and anything else selects
    /// psiValue.
    /// </summary>
    private UltraOptionSet ultraOptionSetPsiModelCalculation;
    private UltraExpandableGroupBox ultraExpandableGroupBoxPSI_RENDERING;
    private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanelPSI_RENDERING;
    private UltraCheckEditor cbxDrawLegend;
    private UltraCheckEditor cbxDrawCoordinateSystem;
    private UltraLabel uliIsotherms;
    /// <summary>
    /// Isotherm step distance editor, two decimals, capped at 1000. Its ValueChanged goes to
    /// _UpdateDrawingPropertiesIsoDistance_ClikEventHandler.
    /// </summary>
    private Brivelin.CyGUI.Controls.NumericEditor geIsotherms;
    private UltraLabel uliIsotherms2;
    private UltraLabel uliFillColorTransparente;
    /// <summary>
    /// Track bar in percent, 10 to 100. PSI_DRAW_VisualizationCalc maps it to
    /// DrawFillTransparentFactor 0.1 to 1.0.
    /// </summary>
    private UltraTrackBar geExTransparency;
    private UltraLabel uliRepresentationMode;
    /// <summary>
    /// Five-item representation list. Its SelectedIndex is set from (int)RepMode, so the item order
    /// follows that enum.
    /// </summary>
    private UltraComboEditor uosRepresentationMode;
    private UltraCheckEditor cbxDisplayIsotherms;
    private UltraCheckEditor cbxQualityFEMColored;
    private UltraCheckEditor cbxShowPsiFeLinesColored;
    private UltraCheckEditor cbxMacroDrawSectionViewSymbols;
    private UltraCheckEditor cbxDrawBoundary;
    private UltraExpandableGroupBox ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW;
    private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW;
    private UltraButton ubPostCalcCalcProtokol;
    private UltraExpandableGroupBox ultraExpandableGroupBoxPSI_CAD_VIEW;
    private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanelPSI_CAD_VIEW;
    private UltraButton ubSectionViewSymbolOptions;
    private UltraButton ultraButtonPrintOutSetup;
    private UltraButton ultraButtonPrintOut;
    private UltraCheckEditor cbxDrawHoleElements;
    private UltraExpandableGroupBox ultraExpandableGroupBoxPSI_V3D;
    private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanelPSI_V3D;
    private UltraGroupBox ultraGroupBox3D;
    private UltraCheckEditor cbxDrawMacroElements;
    private UltraButton ucbObjectColors_V3D;
    private UltraCheckEditor cbxDrawMacroBoundElements;
    private UltraCheckEditor cbxDrawBoundarysOfMacLocal;
    private UltraLabel uliFemSize;
    /// <summary>
    /// Maximum finite element size as a double with four decimals and a maximum of 10. Changes go
    /// through _UpdateDrawingPropertiesCalcParam.
    /// </summary>
    private Brivelin.CyGUI.Controls.NumericEditor neFemSize;
    private UltraLabel ultraLabel29;
    /// <summary>
    /// Three-item option set whose CheckedIndex is cast to eDrawElementScale. Changes go to
    /// _UpdateDrawingPropertiesConstGeometrie.
    /// </summary>
    private UltraOptionSet uosSection1DElementSize;
    private UltraCheckEditor cbxDrawCollisionSolids;
    private UltraButton ucbPerspectiveViewDirectionOptions_V3D;
    private UltraCheckEditor cbxDrawUValueAreaElements;
    private UltraCheckEditor cbxDrawSector;
    private UltraCheckEditor cbxDrawColorBar;
    private UltraCheckEditor cbxShowBoundaryLegend;
    private UltraCheckEditor cbxDrawPlot;
    private UltraCheckEditor cbxDrawMacroElementSolids;
    protected internal combit.ListLabel23.ListLabel listLabel1;
    #endregion Designer Stuff

    #region Constructor & Overrides
    /// <summary>
    /// Standard Constructor
    /// </summary>
    public PsiTherm3DMainCrtl()
    {
      InitializeComponent();
      // The info and remark text boxes only copy their text into the properties through
      // UpdateView. Unlike the other editors, they raise no change events.
      this.uteInfomGeneNumber.ValueChanged += this.UpdateView;
      this.uteInfoGeneName1.ValueChanged += this.UpdateView;
      this.uteDrawingRemark.ValueChanged += this.UpdateView;
      this.uteDrawingRemark2.ValueChanged += this.UpdateView;
      this.uteDrawingRemark3.ValueChanged += this.UpdateView;
      this.uteDrawingRemark4.ValueChanged += this.UpdateView;
    }
    //==============================================================================================================
    //Public methods and properties

    //******************************************************************************************
    /// <summary>The PsiDetail 3D properties</summary>
    public PsiDetail3DProperties PsiDetailProps
    {
      // The as-cast yields null until SetPsiDetailPropertiesReference has stored an object of this
      // type.
      get { return m_PsiDetailProps as PsiDetail3DProperties; }
    }
    //******************************************************************************************
    /// <summary>The plot 2D view properties</summary>
    public Plot2DProperties Plot2DViewProps
    {
      // Null unless the current view is a perspective or section view whose foil holds plot data.
      get { return m_Plot2DViewProps as Plot2DProperties; }
    }
    //******************************************************************************************
    /// <summary> TheView</summary>
    public IView TheViewRef
    {
      // The view last accepted by SetPsiDetailPropertiesReference, or null before that.
      get { return m_TheView; }
    }
    #endregion

    //******************************************************************************************
    protected override void OnLayout(LayoutEventArgs e)
    {
      base.OnLayout(e);
      // Falls back to index 2 when nothing is selected, for example before any properties have
      // been loaded.
      if (this.uosRepresentationMode.SelectedIndex < 0)
        this.uosRepresentationMode.SelectedIndex = 2;
      // Hidden on every layout pass, so a visibility setting from the designer or resources never
      // takes effect for this group.
      this.ultraExpandableGroupBoxPSI_V3D.Visible = false;
    }
    //******************************************************************************************
    /// <summary>Called right before the user control loses the input focus.</summary>
    protected override void OnLeave(System.EventArgs e)
    {
      // Leaving the control commits the current control values into the property objects, unless a
      // copy is already running.
      if (!this.m_SkipUpDateDialogData)
        this.UpdateDialogData(true);
      base.OnLeave(e);
    }

    //calling events
    //******************************************************************************************
    private void ChangeDrawingProperties(PsiEventArgs a)
    {
      // Without subscribers nothing is raised; the calculation variant below works the same way.
      if (OnChangeDrawingProperties != null)
        OnChangeDrawingProperties(a);
    }
    //******************************************************************************************
    private void ChangeCalculateProperties(PsiEventArgs a)
    {
      if (OnChangeCalculateProperties != null)
        OnChangeCalculateProperties(a);
    }

    //******************************************************************************************
    private void UpdateView(object sender, System.EventArgs e)
    {
      // Silent commit: copies every control value into the properties without raising either
      // change event.
      if (!this.m_SkipUpDateDialogData)
      {
        UpdateDialogDataResult result = this.UpdateDialogData(true);
      }
    }
    //******************************************************************************************
    // Drawing properties:
    private void _UpdateDrawingProperties(object sender, System.EventArgs e)
    {
      // Shared handler for the draw check boxes and the representation list. Listeners get eClick
      // before and eClicked after UpdateDialogData(true) writes the controls back, so they can
      // compare the old and new settings.
      if (this.m_SkipUpDateDialogData)
        return;
      //-------------
      this.ChangeDrawingProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
      //---------------
      UpdateDialogDataResult result = this.UpdateDialogData(true);
      //---------------
      this.ChangeDrawingProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClicked));
    }
    //******************************************************************************************
    // calc parameters and render paramters
    private void _UpdateDrawingPropertiesCalcParam(object sender, System.EventArgs e)
    {
      //---------------
      PsiDetail3DProperties ps = this._GetPsiDetailProps();
      // This handler has no skip-flag check. When UpdateDialogData loads neFemSize from the same
      // properties, the difference below is zero or within the tolerance, so the load triggers
      // nothing further.
      if (ps == null)
        return;
      // The tolerance of 1e-4 fits the editor's four decimals: 0.2500 against 0.25004 counts as
      // unchanged, while 0.2500 against 0.2502 counts as a change.
      if (Math.Abs(neFemSize.Value - ps.CalcMaxFiniteElementSize) > 1e-4)
      {
        // Declining the confirmation reloads the controls from the properties, which puts the
        // previous size back into neFemSize.
        if (!YNConfModifyPsi3DElement())
        {
          UpdateDialogDataResult result = this.UpdateDialogData(false);
          return;
        }
        this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
        UpdateDialogDataResult result2 = this.UpdateDialogData(true);
        // Completes with eClickedAndClearMesh, the same code used after the extended calculation
        // options change. A calculation type change completes with eClickedAndClearCalculate
        // instead.
        this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));
       }

    }

    //******************************************************************************************
    // constsruct gemetrie in psi
    private void _UpdateDrawingPropertiesConstGeometrie(object sender, System.EventArgs e)
    {
      // Wired to the section element size option set, with no confirmation prompt. It raises a
      // calculation eClick, then two drawing events, eClickedConstructSolidGeometrie and then
      // eClicked, after the commit.
      if (this.m_SkipUpDateDialogData)
        return;
      //---------------
      this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
      UpdateDialogDataResult result = this.UpdateDialogData(true);
      this.ChangeDrawingProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedConstructSolidGeometrie));
      this.ChangeDrawingProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClicked));

    }

    //******************************************************************************************
    // model calculation
    private void _UpdateDrawingPropertiesValueChanged(object sender, System.EventArgs e)
    {
      // Same confirm-then-commit sequence as the element size change, but without a value
      // comparison. Any call prompts when heat flows exist and ends with eClickedAndClearMesh.
      if (this.m_SkipUpDateDialogData)
        return;
      if (!this.YNConfModifyPsi3DElement())
      {
        UpdateDialogDataResult result = this.UpdateDialogData(false);
        return;
      }
      this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
      UpdateDialogDataResult res = this.UpdateDialogData(true);
      this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));

    }

    //******************************************************************************************
    // model calculation
    private void _UpdateDrawingPropertiesValueChanged1(object sender, System.EventArgs e)
    {
      if (this.m_SkipUpDateDialogData)
        return;
      // Wired to the calculation type option set. The prompt uses the one-argument overload
      // (PsiDetail title, WantYouToModifyIt question), and completion is
      // eClickedAndClearCalculate.
      if (!this.YNConfModifyPsi3DElement(ResourceHelper.GetString("PsiDetail")))
      {
        // Declining reloads the controls, returning the option set to the stored CalcType. The
        // skip flag keeps that reset from re-entering this handler.
        UpdateDialogDataResult result1 = this.UpdateDialogData(false);
        return;
      }
      this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
      UpdateDialogDataResult res = this.UpdateDialogData(true);
      this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearCalculate));
    }

    //==============================================================================================================

    #region Visualization of the user inputs

    #region item properties of the PsiDetail3DProperties dialog
    //******************************************************************************************
    private void PSI_SIZE_VALUES_VisualizationCalc(bool inputsFromUI)
    {
      // inputsFromUI false loads the controls from the properties, and true writes the control
      // values into them. A null property object makes this a no-op.
      PsiDetail3DProperties ps = this._GetPsiDetailProps();
      if (ps == null)
        return;
      if (inputsFromUI == false)
      {
        //UI Input. Place the properties in the respective UI elements
        this.ultraOptionSetPsiModelCalculation.CheckedIndex = (int)ps.CalcType;
        this.neFemSize.Value = ps.CalcMaxFiniteElementSize;
      }
      else
      {
        //UI Output. Collect UI entries and place them into the properties of the object.
        switch (this.ultraOptionSetPsiModelCalculation.CheckedIndex)
        {
          // Only index 1 maps to fValue. Index 0 and no selection (-1) both become psiValue.
          case 1: ps.CalcType = ePsiTherm3DTypeOfCalculation.fValue; break;
          default: ps.CalcType = ePsiTherm3DTypeOfCalculation.psiValue; break;
        }
        ps.CalcMaxFiniteElementSize = this.neFemSize.Value;
      }
    }
    //******************************************************************************************
    private void PSI_INFO_VisualizationCalc(bool inputsFromUI)
    {
      PsiDetail3DProperties ps = this._GetPsiDetailProps();
      if (ps == null)
        return;
      // Field-by-field copy of the number, the name and four remark texts, in the direction chosen
      // by inputsFromUI.
      if (inputsFromUI == false)
      {
        //UI Input. Place the properties in the respective UI elements
        this.uteInfomGeneNumber.Text = ps.GenePosNum;
        this.uteInfoGeneName1.Text = ps.GenePosName1;
        this.uteDrawingRemark.Text = ps.RemarkText1;
        this.uteDrawingRemark2.Text = ps.RemarkText2;
        this.uteDrawingRemark3.Text = ps.RemarkText3;
        this.uteDrawingRemark4.Text = ps.RemarkText4;
      }
      else
      {
        //UI Output. Collect UI entries and place them into the properties of the object.
        ps.GenePosNum = this.uteInfomGeneNumber.Text;
        ps.GenePosName1 = this.uteInfoGeneName1.Text;
        ps.RemarkText1 = this.uteDrawingRemark.Text;
        ps.RemarkText2 = this.uteDrawingRemark2.Text;
        ps.RemarkText3 = this.uteDrawingRemark3.Text;
        ps.RemarkText4 = this.uteDrawingRemark4.Text;
      }
    }
    //******************************************************************************************
    private void PSI_DRAW_VisualizationCalc(bool inputsFromUI)
    {
      PsiDetail3DProperties ps = this._GetPsiDetailProps();
      if (ps == null)
        return;
      // Non-null plot properties switch this method into plot mode: plot controls are enabled and
      // bound to psPlot, and element-drawing switches are disabled. Otherwise the reverse applies
      // and ps is used.
      Plot2DProperties psPlot = this.Plot2DViewProps;


      if (inputsFromUI == false)
      {
        //UI Input. Place the properties in the respective UI elements
        if (psPlot != null)
        {
          //disable
          this.uosRepresentationMode.Enabled = true;
          // Element-only switches are greyed out in plot mode.
          this.cbxDrawHoleElements.Enabled = false;
          this.cbxDrawBoundary.Enabled = false;
          this.cbxMacroDrawSectionViewSymbols.Enabled = false;
          this.cbxDrawCollisionSolids.Enabled = false;


          this.cbxShowPsiFeLinesColored.Enabled = true;
          this.cbxQualityFEMColored.Enabled = true;
          this.geExTransparency.Enabled = true;
          this.cbxDrawSector.Enabled = true;
          this.geIsotherms.Enabled = true;
          this.cbxDisplayIsotherms.Enabled = true;
          this.cbxDrawLegend.Enabled = true;
          this.cbxDrawCoordinateSystem.Enabled = true;
          this.uliIsotherms.Enabled = true;
          this.uliFillColorTransparente.Enabled = true;
          this.uliIsotherms2.Enabled = true;
          this.cbxDrawColorBar.Enabled = true;
          this.cbxDrawPlot.Enabled = true;
          this.cbxShowBoundaryLegend.Enabled = true;
          //-----
          //values:
          this.uosRepresentationMode.SelectedIndex = (int)psPlot.RepMode;
          this.cbxShowPsiFeLinesColored.Checked = psPlot.DrawFEMElements;
          this.cbxQualityFEMColored.Checked = psPlot.DrawFillColor;
          // Converts the factor to percent, so 0.35 becomes 35. Rounding keeps 0.29 * 100 =
          // 28.999... from truncating to 28.
          this.geExTransparency.Value = (int)Math.Round(psPlot.DrawFillTransparentFactor * 100.0);
          this.cbxDisplayIsotherms.Checked = psPlot.DrawIsotherms;
          this.geIsotherms.Value = psPlot.DrawIsoStepDistance;
          this.cbxDrawCoordinateSystem.Checked = psPlot.DrawLabels;
          this.cbxDrawLegend.Checked = psPlot.DrawPrintBox;
          this.cbxDrawSector.Checked = psPlot.DrawSectionViewSymbols;
          this.cbxDrawColorBar.Checked = psPlot.DrawColorBar;
          this.cbxDrawPlot.Checked = psPlot.DrawMaterialLegend;
          this.cbxShowBoundaryLegend.Checked = psPlot.DrawBoundaryLegend;
          // Returning here leaves every element control below untouched in plot mode.
          return;
        }
        //ps!=null
        //disable
        this.cbxDrawColorBar.Enabled = false;
        this.cbxDrawPlot.Enabled = false;
        this.cbxShowBoundaryLegend.Enabled = false;

        this.uosRepresentationMode.Enabled = true;
        this.cbxDrawHoleElements.Enabled = true;
        this.cbxDrawBoundary.Enabled = true;
        this.cbxMacroDrawSectionViewSymbols.Enabled = true;
        this.cbxDrawCollisionSolids.Enabled = true;

        this.cbxShowPsiFeLinesColored.Enabled = false;
        this.cbxQualityFEMColored.Enabled = false;
        this.geExTransparency.Enabled = false;
        this.cbxDrawSector.Enabled = false;
        this.geIsotherms.Enabled = false;
        this.cbxDisplayIsotherms.Enabled = false;
        this.cbxDrawLegend.Enabled = false;
        this.cbxDrawCoordinateSystem.Enabled = false;
        this.uliIsotherms.Enabled = false;
        this.uliFillColorTransparente.Enabled = false;
        this.uliIsotherms2.Enabled = false;
        // With an active element, each optional switch stays enabled only when the element has
        // something of that kind. For example, zero collision solids disables
        // cbxDrawCollisionSolids, and cbxDrawSector, disabled just above, is re-enabled when macro
        // elements exist. Without an active element, the enabled states set above remain.
        PsiDetail3DElement element = PsiTherm3D.GetActivePsiDetail3DElement();
        if (element != null)
        {
          cbxDrawCollisionSolids.Enabled = element.CollisionSolids.Count > 0;
          cbxDrawBoundary.Enabled = element.GetMacroBoundingElements().Count > 0;
          cbxDrawHoleElements.Enabled = element.GetMacroHoleElements().Count > 0;
          cbxDrawSector.Enabled = element.GetMacroElements().Count > 0;
        }
        //values:
        this.uosRepresentationMode.SelectedIndex = (int)ps.RepMode;
        this.cbxDrawHoleElements.Checked = ps.DrawHoleElements;
        this.cbxDrawBoundary.Checked = ps.DrawBoundary;
        this.cbxDrawUValueAreaElements.Checked = ps.DrawUValueAreaElements;
        this.cbxDrawCollisionSolids.Checked = ps.DrawCollisionSolids;
        this.cbxDrawSector.Checked = ps.DrawSectionViewSymbols;
        this.cbxDrawMacroElements.Checked = ps.DrawMacroElements;
        this.cbxDrawMacroElementSolids.Checked = ps.DrawMacroElementSolids;
        this.cbxDrawMacroBoundElements.Checked = ps.DrawMacroBoundElements;
        this.cbxDrawBoundarysOfMacLocal.Checked = ps.DrawBoundarysOfMacLocal;
        // CheckedIndex comes straight from the enum value, so the option order follows
        // eDrawElementScale.
        this.uosSection1DElementSize.CheckedIndex = (int)ps.DrawElementScale;
      }
      else  //not inputsFromUI
      {
        // The write-back is split on plot mode in the same way as the load.
        if (psPlot != null)
        {
          //ui out
          psPlot.SetDrawingElementsModus(this.uosRepresentationMode.SelectedIndex);
          //---------
          psPlot.DrawFEMElements = this.cbxShowPsiFeLinesColored.Checked;
          psPlot.DrawFillColor = this.cbxQualityFEMColored.Checked;
          // Converts percent to a factor, so a track bar value of 35 stores 0.35.
          psPlot.DrawFillTransparentFactor = this.geExTransparency.Value / 100.0;
          psPlot.DrawIsotherms = this.cbxDisplayIsotherms.Checked;
          psPlot.DrawIsoStepDistance = this.geIsotherms.Value;
          psPlot.DrawLabels = this.cbxDrawCoordinateSystem.Checked;
          psPlot.DrawPrintBox = this.cbxDrawLegend.Checked;
          psPlot.DrawSectionViewSymbols = this.cbxDrawSector.Checked;
          psPlot.DrawColorBar = this.cbxDrawColorBar.Checked;
          psPlot.DrawMaterialLegend = this.cbxDrawPlot.Checked;
          psPlot.DrawBoundaryLegend = this.cbxShowBoundaryLegend.Checked;
        }
        else
        {
          //setDrawModus
          ps.SetDrawingElementsModus(this.uosRepresentationMode.SelectedIndex);
          // RepMode is read back after SetDrawingElementsModus, so the dependent check box follows
          // the mode actually stored.
          eDrawingElementRepresentationMode mymode = ps.RepMode;
          switch (mymode)
          {
            // Mesh and boundary-only modes force the U-value area switch off and disable it.
            // Because this runs before the assignments below, DrawUValueAreaElements is stored as
            // false in those modes.
            case eDrawingElementRepresentationMode.mesh:
            case eDrawingElementRepresentationMode.boundaryOnly:
              this.cbxDrawUValueAreaElements.Checked = false;
              this.cbxDrawUValueAreaElements.Enabled = false;
              break;

            default:
              this.cbxDrawUValueAreaElements.Enabled = true;
              break;
          }
          //----------
          // ui out
          ps.DrawHoleElements = this.cbxDrawHoleElements.Checked;
          ps.DrawBoundary = this.cbxDrawBoundary.Checked;
          ps.DrawUValueAreaElements = this.cbxDrawUValueAreaElements.Checked;
          ps.DrawCollisionSolids = this.cbxDrawCollisionSolids.Checked;
          ps.DrawSectionViewSymbols = this.cbxDrawSector.Checked;
          ps.DrawMacroElements = this.cbxDrawMacroElements.Checked;
          ps.DrawMacroElementSolids = this.cbxDrawMacroElementSolids.Checked;
          ps.DrawMacroBoundElements = this.cbxDrawMacroBoundElements.Checked;
          ps.DrawBoundarysOfMacLocal = this.cbxDrawBoundarysOfMacLocal.Checked;
          // Any exception from this assignment is swallowed, so the method and UpdateDialogData
          // finish normally.
          try
          {
            ps.DrawElementScale = (eDrawElementScale)this.uosSection1DElementSize.CheckedIndex;
          }
          catch { }
        }//if plot


      }//else  not inputsFromUI}
    }
    #endregion item properties of the PsiDetail3DProperties dialog


    #endregion Visualization of the user inputs
    //==============================================================================================================

    #region Create and update DialogData from and to class DialogData.
    //******************************************************************************************
    internal UpdateDialogDataResult UpdateDialogData(bool p_UpdateToDialog)
    {
      // Central copy routine: true copies the controls into the property objects, and false fills
      // the controls from them. It returns eNone when a copy is already running or an exception
      // occurs, eOk after loading and eOKSomeFewCorrections after writing; the callers here
      // discard the result.
      try
      {
        if (m_SkipUpDateDialogData)
          return UpdateDialogDataResult.eNone;
        PsiDetail3DProperties s = this._GetPsiDetailProps();
        // Set before the copies so control events raised by the assignments return early. It is
        // cleared on both the normal and the exception path.
        m_SkipUpDateDialogData = true;
        UpdateDialogDataResult result = UpdateDialogDataResult.eOk;
        //------
        //Output to dialog
        PSI_INFO_VisualizationCalc(p_UpdateToDialog);
        PSI_SIZE_VALUES_VisualizationCalc(p_UpdateToDialog);
        PSI_DRAW_VisualizationCalc(p_UpdateToDialog);
        //------
        if (!p_UpdateToDialog)
        {
          result = UpdateDialogDataResult.eOk;
        }
        else
        {
          result = UpdateDialogDataResult.eOKSomeFewCorrections;
        }
        //

        m_SkipUpDateDialogData = false;
        //------
        return result;
      }
      catch (Exception exc)
      {
        // Resets the guard so later edits are not ignored for good. Only the stack trace is
        // logged, not the exception message.
        m_SkipUpDateDialogData = false;
        Brivelin.PrilaZo.Logging.Log(this,
                    exc.StackTrace,
                    Brivelin.PrilaZo.LoggingType.eError);
        return UpdateDialogDataResult.eNone;
      }
    }

    //******************************************************************************************
    /// <summary>Get the PsiDetailProperties. Take a copy of the stored ones, if there
    /// isn't still a Psi-Detail.</summary>
    private PsiDetail3DProperties _GetPsiDetailProps()
    {
      // Without a stored reference, this clones the first PsiDetail3DProperties among the base
      // properties registered for PsiDetail3DElement. The clone is not stored, so each call builds
      // a new one and values written to it do not reach m_PsiDetailProps. It returns null when
      // none is found.
      PsiDetail3DProperties ps = m_PsiDetailProps as PsiDetail3DProperties;
      if (ps == null)
      {
        BasePropertiesCollList pL = Brivelin.CyCore.Application.BaseProps.FindBasePropertiesList(
            typeof(PsiDetail3DElement), 0);
        if (pL.Count > 0)
        {
          foreach (BaseProperties p in pL)
          {
            if (p is PsiDetail3DProperties)
              return ((PsiDetail3DProperties)p).Clone() as PsiDetail3DProperties;
          }
        }
      }
      return ps;
    }


    //******************************************************************************************
    private bool YNConfModifyPsi3DElement(string strNotification)
    {
      // Puts the WantYouToModifyIt text as the question under the caller's title.
      return YNConfModifyPsi3DElement(strNotification, ResourceHelper.GetString("WantYouToModifyIt"));
    }

    //******************************************************************************************
    private bool YNConfModifyPsi3DElement()
    {
      // Default wording: the PsiDetail title with the ModifyPsi3DElementQuestion text.
      return YNConfModifyPsi3DElement(ResourceHelper.GetString("PsiDetail"), ResourceHelper.GetString("ModifyPsi3DElementQuestion"));
    }

    //******************************************************************************************
    private bool YNConfModifyPsi3DElement(string strNotification, string strAsk)
    {
      // With no view, the change goes through without asking.
      IView viewRef = this.TheViewRef;
      if (viewRef == null)
        return true;
      BView foil = viewRef.ViewMap.ViewFoil;
      //---------
      PsiDetail3DElement myPsiDetail3DElement = PsiTherm3D.GetActivePsiDetail3DElement();
      // Asks only when the active element has a mesh with at least one heat flow. No element, no
      // mesh or zero heat flows allows the change silently, and only an explicit No returns false.
      if (myPsiDetail3DElement != null)
      {
        if (myPsiDetail3DElement.DataMacroMesh != null)
        {
          if (myPsiDetail3DElement.DataMacroMesh.heatFlows.Count > 0)
          {
            if (MessageBox.Show(strAsk, strNotification,
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
              return false;
          }
        }
      }
      return true;
    }

    //******************************************************************************************
    /// <summary>Used when PsiDetailProperties are Changed. Initialize the dialog controls with
    /// the specified properties.</summary>
    /// <remarks>The method can only be called when the form hasn't been closed.</remarks>
    public void SetPsiDetailPropertiesReference(PsiDetail3DProperties psiProps, IView theView)
    {
      try
      {
        // Cleared first, so a view without plot data falls back to element mode.
        this.m_Plot2DViewProps = null;
        // These early returns keep the previous m_PsiDetailProps and m_TheView, with the plot
        // properties already cleared, and do not refresh the controls.
        if (theView == null)
          return;
        if (theView.ViewMap == null)
          return;
        // Plot mode is chosen only for the perspective and section view managers, and only when
        // their foil returns plot data.
        if (theView.ViewMap.ViewMan.ViewManKey == PsiTherm3D.VIEMAN_PERSPECTIVE_GUID ||
            theView.ViewMap.ViewMan.ViewManKey == PsiTherm3D.VIEMAN_SECTIONVIEW_GUID)
        {
          if (Plot2DElement.GetPlotData2DFromFoil(theView.ViewMap.ViewFoil) != null)
            this.m_Plot2DViewProps = Plot2DElement.GetPlotData2DFromFoil(theView.ViewMap.ViewFoil).Plot2DProps;
        }
        this.m_PsiDetailProps = psiProps;
        this.m_TheView = theView;
        // Fills the controls from the newly stored objects.
        UpdateDialogDataResult result = this.UpdateDialogData(false);
      }
      catch (Exception exc)
      {
        // Failures are logged and swallowed, so the caller gets no exception.
        Brivelin.PrilaZo.Logging.Log(this,
                    exc.StackTrace,
                    Brivelin.PrilaZo.LoggingType.eError);
        return;
      }
    }


    
    //****************************************************************************************
    private void _UpdateDrawingPropertiesCalcParam_ClikEventHandler(object sender, System.EventArgs e)
    {
      // Copies six extended calculation settings into a modal dialog. On OK and after
      // confirmation, they are written back and the eClick/eClickedAndClearMesh pair is raised;
      // Cancel changes nothing.
      PsiDetail3DProperties s = this._GetPsiDetailProps();
      if (s == null)
        return;

      PsiTherm3DMainCalcExDlg form = new PsiTherm3DMainCalcExDlg();
      form.CalcSewElements = s.CalcSewElements;
      form.CalcAdaptiveTopologyOptimization = s.CalcAdaptiveTopologyOptimization;
      form.CalcIndicatorVariableElementSize = s.CalcIndicatorVariableElementSize;
      form.CalcMaxiFiniteElementSizeOnBorder = s.CalcMaxiFiniteElementSizeOnBorder;
      form.CalcWithVariableElementSize = s.CalcWithVariableElementSize;
      form.CalcWith8NodeElements = s.CalcWith8NodeElements;


      DialogResult result = form.ShowDialog();
      //-----------------------
      if (result == DialogResult.OK)
      {
        if (!this.YNConfModifyPsi3DElement())
        {
          // Declining reloads the controls, and the dialog's values are discarded.
          UpdateDialogDataResult result3 = this.UpdateDialogData(false);
          return;
        }

        s.CalcSewElements = form.CalcSewElements;
        s.CalcAdaptiveTopologyOptimization = form.CalcAdaptiveTopologyOptimization;
        s.CalcIndicatorVariableElementSize = form.CalcIndicatorVariableElementSize;
        s.CalcMaxiFiniteElementSizeOnBorder = form.CalcMaxiFiniteElementSizeOnBorder;
        s.CalcWithVariableElementSize = form.CalcWithVariableElementSize;
        s.CalcWith8NodeElements = form.CalcWith8NodeElements;
        //---------
        this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
        // Commits the remaining controls too, between the two calculation events.
        UpdateDialogDataResult result2 = this.UpdateDialogData(true);
        this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedAndClearMesh));

      }
    }

    //****************************************************************************************
    private void _UpdateDrawingPropertiesPersViewDir_ClikEventHandler(object sender, System.EventArgs e)
    {
      // Edits isotherm drawing options in a modal dialog, including the free isotherm entries. No
      // confirmation is asked and UpdateDialogData is not run.
      PsiDetail3DProperties s = this._GetPsiDetailProps();
      if (s == null)
        return;

      PsiTherm3DMainDrawExDlg form = new PsiTherm3DMainDrawExDlg();
      form.DrawIsoColored = s.DrawIsoColored;
      form.DrawIsoWithLettering = s.DrawIsoWithLettering;
      form.DrawIsoLetteringHeight = s.DrawIsoLetteringHeight;
      form.DrawFreeIsoLineWidth = s.DrawFreeIsoLineWidth;
      // Exactly two free isotherm slots, indices 0 and 1, are transferred, so each of the three
      // arrays needs at least two entries.
      for (int i = 0; i < 2; i++)
      {
        form.DrawFreeIsoWithSet(i, s.DrawFreeIsoWith[i]);
        form.DrawFreeIsoTempSet(i, s.DrawFreeIsoTemp[i]);
        form.DrawFreeIsoColorSet(i, s.DrawFreeIsoColor[i]);
      }
      //--------------------
      DialogResult result = form.ShowDialog();
      //--------------
      if (result == DialogResult.OK)
      {
        // Detects a change before overwriting. A lettering height within 1e-5 counts as equal, for
        // example 2.5 against 2.500004.
        bool bChanged = Math.Abs(form.DrawIsoLetteringHeight - s.DrawIsoLetteringHeight) > 1e-5 ||
                            form.DrawIsoColored != s.DrawIsoColored ||
                            form.DrawIsoWithLettering != s.DrawIsoWithLettering ||
                            form.DrawFreeIsoLineWidth != s.DrawFreeIsoLineWidth;
        s.DrawIsoColored = form.DrawIsoColored;
        s.DrawIsoWithLettering = form.DrawIsoWithLettering;
        s.DrawIsoLetteringHeight = form.DrawIsoLetteringHeight;
        s.DrawFreeIsoLineWidth = form.DrawFreeIsoLineWidth;
        for (int i = 0; i < 2; i++)
        {
          // Each slot is compared before it is overwritten. Once bChanged is true, the remaining
          // comparisons are skipped, but the values are still copied.
          if (!bChanged) bChanged = (s.DrawFreeIsoWith[i] != form.DrawFreeIsoWithGet(i));
          if (!bChanged) bChanged = (Math.Abs(s.DrawFreeIsoTemp[i] - form.DrawFreeIsoTempGet(i)) > 1e-5);
          if (!bChanged) bChanged = (s.DrawFreeIsoColor[i] != form.DrawFreeIsoColorGet(i));
          s.DrawFreeIsoWith[i] = form.DrawFreeIsoWithGet(i);
          s.DrawFreeIsoTemp[i] = form.DrawFreeIsoTempGet(i);
          s.DrawFreeIsoColor[i] = form.DrawFreeIsoColorGet(i);
        }
        // Only a real change raises eClickedChangeIsoThermDistance; pressing OK without edits
        // raises nothing.
        if (bChanged)
        {
          this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedChangeIsoThermDistance));
        }
      }
    }

    //****************************************************************************************
    private void _UpdateDrawingPropertiesIsoDistance_ClikEventHandler(object sender, System.EventArgs e)
    {
      // Guarded so that loading geIsotherms from the properties raises no event.
      if (this.m_SkipUpDateDialogData)
        return;
      Plot2DProperties psPlot = this.Plot2DViewProps;
      if (psPlot != null)
      {
        // Compares before UpdateDialogData(true), which copies geIsotherms into
        // DrawIsoStepDistance and would make the difference zero. Going from 1.00 to 2.50 differs
        // by 1.5, so the event fires after the commit.
        bool bChangedPlot = Math.Abs(geIsotherms.Value - psPlot.DrawIsoStepDistance) > 1e-5;
        UpdateDialogDataResult resultPlot = this.UpdateDialogData(true);
        if (bChangedPlot)
          this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedChangeIsoThermDistance));
      }
      else
      {
        // Element mode compares against the element's step distance, and the commit still runs
        // when nothing changed.
        PsiDetail3DProperties s = this._GetPsiDetailProps();
        if (s == null)
          return;

        //set
        bool bChanged = Math.Abs(geIsotherms.Value - s.DrawIsoStepDistance) > 1e-5;

        UpdateDialogDataResult result = this.UpdateDialogData(true);
        if (bChanged)
          this.ChangeCalculateProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClickedChangeIsoThermDistance));
      }
    }

    //***********************************************************************************)
    private void _UpdateDrawingPropertiesIsoDistance_ValueChanged(object sender, System.EventArgs e)
    {
    }

    //****************************************************************************************
    // user buttons
    private void _UpdateDrawingPropertiesProtocolPost_ClikEventHandler(object sender, System.EventArgs e)
    {
      // Shows the active element's calculation protocol; nothing happens without an active
      // element.
      PsiDetail3DElement m = PsiTherm3D.GetActivePsiDetail3DElement();
      if (null != m)
      {
        m.ShowCalculationProtocol();
      }
    }
    //****************************************************************************************
    // Transparency
    private void _UpdateDrawingPropertiesTransparency_ValueChanged(object sender, System.EventArgs e)
    {
      // While dragging, each value change is written silently; the redraw request comes from the
      // MouseUp handler below.
      if (!this.m_SkipUpDateDialogData)
      {
        UpdateDialogDataResult result = this.UpdateDialogData(true);
      }
    }
    //****************************************************************************************
    private void _UpdateDrawingPropertiesMouseUp(object sender, MouseEventArgs e)
    {
      // Raises eClick and then eClicked on mouse release, without another commit, because
      // ValueChanged already wrote the value.
      if (this.m_SkipUpDateDialogData)
        return;
      this.ChangeDrawingProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClick));
      this.ChangeDrawingProperties(new PsiEventArgs(sender, this, ePsiEventArgsDescription.eClicked));
    }
    //****************************************************************************************
    private void _ActiveRefreshCad(object sender, System.EventArgs e)
    {
      if (this.m_SkipUpDateDialogData)
        return;
      // Wired to the print-out button. It passes this control and a tag string in place of sender
      // and control, and that tag is all that separates it from _PrintPreviewCad, since both use
      // eClickedPrintOut.
      this.ChangeCalculateProperties(new PsiEventArgs(this, "ActiveRefreshCad", ePsiEventArgsDescription.eClickedPrintOut));
    }

    //****************************************************************************************
    private void _PrintPreviewCad(object sender, System.EventArgs e)
    {
      if (this.m_SkipUpDateDialogData)
        return;
      // Wired to the print-out setup button, with the same event code and its own tag.
      this.ChangeCalculateProperties(new PsiEventArgs(this, "PrintPreviewCad", ePsiEventArgsDescription.eClickedPrintOut));
    }

    //****************************************************************************************
    private void _UpdateElementPropsLampShadowCouplings_ClikEventHandler(object sender, System.EventArgs e)
    {

    }

    #endregion Create and update DialogData from and to class DialogData.

    //******************************************************************************************
    protected override void Dispose(bool disposing)
    {
      // components is the container passed to the ListLabel constructor in InitializeComponent.
      if (disposing && components != null)
        components.Dispose();
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code
    //******************************************************************************************
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiTherm3DMainCrtl));
      Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
      Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
      Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
      Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
      Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
      Infragistics.Win.ValueListItem valueListItem5 = new Infragistics.Win.ValueListItem();
      Infragistics.Win.ValueListItem valueListItem6 = new Infragistics.Win.ValueListItem();
      Infragistics.Win.ValueListItem valueListItem7 = new Infragistics.Win.ValueListItem();
      Infragistics.Win.ValueListItem valueListItem8 = new Infragistics.Win.ValueListItem();
      Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
      Infragistics.Win.ValueListItem valueListItem9 = new Infragistics.Win.ValueListItem();
      Infragistics.Win.ValueListItem valueListItem10 = new Infragistics.Win.ValueListItem();
      Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
      this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
      this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
      this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
      this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
      this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
      this.ultraPanel1 = new Infragistics.Win.Misc.UltraPanel();
      this.ultraExpandableGroupBoxPSI_V3D = new Infragistics.Win.Misc.UltraExpandableGroupBox();
      this.ultraExpandableGroupBoxPanelPSI_V3D = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
      this.ubSectionViewSymbolOptions = new Infragistics.Win.Misc.UltraButton();
      this.ultraGroupBox3D = new Infragistics.Win.Misc.UltraGroupBox();
      this.cbxDrawMacroElementSolids = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.ultraLabel29 = new Infragistics.Win.Misc.UltraLabel();
      this.uosSection1DElementSize = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
      this.cbxDrawBoundarysOfMacLocal = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxDrawMacroBoundElements = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxDrawMacroElements = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxMacroDrawSectionViewSymbols = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.ucbObjectColors_V3D = new Infragistics.Win.Misc.UltraButton();
      this.ultraExpandableGroupBoxPSI_CAD_VIEW = new Infragistics.Win.Misc.UltraExpandableGroupBox();
      this.ultraExpandableGroupBoxPanelPSI_CAD_VIEW = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
      this.ultraButtonPrintOutSetup = new Infragistics.Win.Misc.UltraButton();
      this.ultraButtonPrintOut = new Infragistics.Win.Misc.UltraButton();
      this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW = new Infragistics.Win.Misc.UltraExpandableGroupBox();
      this.ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
      this.ubPostCalcCalcProtokol = new Infragistics.Win.Misc.UltraButton();
      this.ultraExpandableGroupBoxPSI_RENDERING = new Infragistics.Win.Misc.UltraExpandableGroupBox();
      this.ultraExpandableGroupBoxPanelPSI_RENDERING = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
      this.cbxShowBoundaryLegend = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxDrawPlot = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxDrawColorBar = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxDrawSector = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxDrawUValueAreaElements = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.ucbPerspectiveViewDirectionOptions_V3D = new Infragistics.Win.Misc.UltraButton();
      this.cbxDrawCollisionSolids = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxDrawHoleElements = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxDrawLegend = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxDrawCoordinateSystem = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.uliIsotherms = new Infragistics.Win.Misc.UltraLabel();
      this.geIsotherms = new Brivelin.CyGUI.Controls.NumericEditor();
      this.uliIsotherms2 = new Infragistics.Win.Misc.UltraLabel();
      this.uliFillColorTransparente = new Infragistics.Win.Misc.UltraLabel();
      this.geExTransparency = new Infragistics.Win.UltraWinEditors.UltraTrackBar();
      this.uliRepresentationMode = new Infragistics.Win.Misc.UltraLabel();
      this.uosRepresentationMode = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
      this.cbxDisplayIsotherms = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxQualityFEMColored = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxShowPsiFeLinesColored = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.cbxDrawBoundary = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.ultraExpandableGroupBoxPSI_CALCULATE = new Infragistics.Win.Misc.UltraExpandableGroupBox();
      this.ultraExpandableGroupBoxPanelPSI_CALCULATE = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
      this.uliFemSize = new Infragistics.Win.Misc.UltraLabel();
      this.neFemSize = new Brivelin.CyGUI.Controls.NumericEditor();
      this.ultraButtonCalcExOptions = new Infragistics.Win.Misc.UltraButton();
      this.ultraGroupBoxCalc = new Infragistics.Win.Misc.UltraGroupBox();
      this.ultraOptionSetPsiModelCalculation = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
      this.ultraExpandableGroupBoxPSI_REMARKS = new Infragistics.Win.Misc.UltraExpandableGroupBox();
      this.ultraExpandableGroupBoxPanelREMARKS = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
      this.uteDrawingRemark4 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.uteDrawingRemark3 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.uteDrawingRemark2 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.uteDrawingRemark = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.ultraExpandableGroupBoxPSI_INFO = new Infragistics.Win.Misc.UltraExpandableGroupBox();
      this.ultraExpandableGroupBoxPanelPSI_INFO = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
      this.uteInfoGeneName1 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.uteInfomGeneNumber = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
      this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
      this.listLabel1 = new combit.ListLabel23.ListLabel(this.components);
      this.ultraPanel1.ClientArea.SuspendLayout();
      this.ultraPanel1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_V3D)).BeginInit();
      this.ultraExpandableGroupBoxPSI_V3D.SuspendLayout();
      this.ultraExpandableGroupBoxPanelPSI_V3D.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3D)).BeginInit();
      this.ultraGroupBox3D.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawMacroElementSolids)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.uosSection1DElementSize)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawBoundarysOfMacLocal)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawMacroBoundElements)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawMacroElements)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxMacroDrawSectionViewSymbols)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_CAD_VIEW)).BeginInit();
      this.ultraExpandableGroupBoxPSI_CAD_VIEW.SuspendLayout();
      this.ultraExpandableGroupBoxPanelPSI_CAD_VIEW.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW)).BeginInit();
      this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW.SuspendLayout();
      this.ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_RENDERING)).BeginInit();
      this.ultraExpandableGroupBoxPSI_RENDERING.SuspendLayout();
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.cbxShowBoundaryLegend)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawPlot)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawColorBar)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawSector)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawUValueAreaElements)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawCollisionSolids)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawHoleElements)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawLegend)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawCoordinateSystem)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.geIsotherms)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.geExTransparency)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.uosRepresentationMode)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDisplayIsotherms)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxQualityFEMColored)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxShowPsiFeLinesColored)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawBoundary)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_CALCULATE)).BeginInit();
      this.ultraExpandableGroupBoxPSI_CALCULATE.SuspendLayout();
      this.ultraExpandableGroupBoxPanelPSI_CALCULATE.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.neFemSize)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxCalc)).BeginInit();
      this.ultraGroupBoxCalc.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraOptionSetPsiModelCalculation)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_REMARKS)).BeginInit();
      this.ultraExpandableGroupBoxPSI_REMARKS.SuspendLayout();
      this.ultraExpandableGroupBoxPanelREMARKS.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.uteDrawingRemark4)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.uteDrawingRemark3)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.uteDrawingRemark2)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.uteDrawingRemark)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_INFO)).BeginInit();
      this.ultraExpandableGroupBoxPSI_INFO.SuspendLayout();
      this.ultraExpandableGroupBoxPanelPSI_INFO.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.uteInfoGeneName1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.uteInfomGeneNumber)).BeginInit();
      this.SuspendLayout();
      // 
      // ultraLabel1
      // 
      resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
      this.ultraLabel1.Name = "ultraLabel1";
      // 
      // ultraLabel2
      // 
      resources.ApplyResources(this.ultraLabel2, "ultraLabel2");
      this.ultraLabel2.Name = "ultraLabel2";
      // 
      // ultraLabel3
      // 
      resources.ApplyResources(this.ultraLabel3, "ultraLabel3");
      this.ultraLabel3.Name = "ultraLabel3";
      // 
      // ultraLabel4
      // 
      resources.ApplyResources(this.ultraLabel4, "ultraLabel4");
      this.ultraLabel4.Name = "ultraLabel4";
      // 
      // ultraLabel5
      // 
      resources.ApplyResources(this.ultraLabel5, "ultraLabel5");
      this.ultraLabel5.Name = "ultraLabel5";
      // 
      // ultraPanel1
      // 
      this.ultraPanel1.AutoScroll = true;
      // 
      // ultraPanel1.ClientArea
      // 
      this.ultraPanel1.ClientArea.Controls.Add(this.ultraExpandableGroupBoxPSI_V3D);
      this.ultraPanel1.ClientArea.Controls.Add(this.ultraExpandableGroupBoxPSI_CAD_VIEW);
      this.ultraPanel1.ClientArea.Controls.Add(this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW);
      this.ultraPanel1.ClientArea.Controls.Add(this.ultraExpandableGroupBoxPSI_RENDERING);
      this.ultraPanel1.ClientArea.Controls.Add(this.ultraExpandableGroupBoxPSI_CALCULATE);
      this.ultraPanel1.ClientArea.Controls.Add(this.ultraExpandableGroupBoxPSI_REMARKS);
      this.ultraPanel1.ClientArea.Controls.Add(this.ultraExpandableGroupBoxPSI_INFO);
      resources.ApplyResources(this.ultraPanel1, "ultraPanel1");
      this.ultraPanel1.Name = "ultraPanel1";
      // 
      // ultraExpandableGroupBoxPSI_V3D
      // 
      this.ultraExpandableGroupBoxPSI_V3D.Controls.Add(this.ultraExpandableGroupBoxPanelPSI_V3D);
      resources.ApplyResources(this.ultraExpandableGroupBoxPSI_V3D, "ultraExpandableGroupBoxPSI_V3D");
      this.ultraExpandableGroupBoxPSI_V3D.ExpandedSize = new System.Drawing.Size(239, 250);
      this.ultraExpandableGroupBoxPSI_V3D.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
      this.ultraExpandableGroupBoxPSI_V3D.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
      this.ultraExpandableGroupBoxPSI_V3D.Name = "ultraExpandableGroupBoxPSI_V3D";
      this.ultraExpandableGroupBoxPSI_V3D.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
      // 
      // ultraExpandableGroupBoxPanelPSI_V3D
      // 
      this.ultraExpandableGroupBoxPanelPSI_V3D.Controls.Add(this.ubSectionViewSymbolOptions);
      this.ultraExpandableGroupBoxPanelPSI_V3D.Controls.Add(this.ultraGroupBox3D);
      this.ultraExpandableGroupBoxPanelPSI_V3D.Controls.Add(this.ucbObjectColors_V3D);
      resources.ApplyResources(this.ultraExpandableGroupBoxPanelPSI_V3D, "ultraExpandableGroupBoxPanelPSI_V3D");
      this.ultraExpandableGroupBoxPanelPSI_V3D.Name = "ultraExpandableGroupBoxPanelPSI_V3D";
      // 
      // ubSectionViewSymbolOptions
      // 
      resources.ApplyResources(this.ubSectionViewSymbolOptions, "ubSectionViewSymbolOptions");
      this.ubSectionViewSymbolOptions.Name = "ubSectionViewSymbolOptions";
      this.ubSectionViewSymbolOptions.Click += new System.EventHandler(this._UpdateElementPropsLampShadowCouplings_ClikEventHandler);
      // 
      // ultraGroupBox3D
      // 
      this.ultraGroupBox3D.Controls.Add(this.cbxDrawMacroElementSolids);
      this.ultraGroupBox3D.Controls.Add(this.ultraLabel29);
      this.ultraGroupBox3D.Controls.Add(this.uosSection1DElementSize);
      this.ultraGroupBox3D.Controls.Add(this.cbxDrawBoundarysOfMacLocal);
      this.ultraGroupBox3D.Controls.Add(this.cbxDrawMacroBoundElements);
      this.ultraGroupBox3D.Controls.Add(this.cbxDrawMacroElements);
      this.ultraGroupBox3D.Controls.Add(this.cbxMacroDrawSectionViewSymbols);
      this.ultraGroupBox3D.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
      this.ultraGroupBox3D.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
      resources.ApplyResources(this.ultraGroupBox3D, "ultraGroupBox3D");
      this.ultraGroupBox3D.Name = "ultraGroupBox3D";
      this.ultraGroupBox3D.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
      // 
      // cbxDrawMacroElementSolids
      // 
      resources.ApplyResources(this.cbxDrawMacroElementSolids, "cbxDrawMacroElementSolids");
      this.cbxDrawMacroElementSolids.Name = "cbxDrawMacroElementSolids";
      this.cbxDrawMacroElementSolids.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // ultraLabel29
      // 
      resources.ApplyResources(this.ultraLabel29, "ultraLabel29");
      this.ultraLabel29.Name = "ultraLabel29";
      // 
      // uosSection1DElementSize
      // 
      this.uosSection1DElementSize.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
      valueListItem1.DataValue = resources.GetString("resource.DataValue");
      resources.ApplyResources(valueListItem1, "valueListItem1");
      valueListItem1.ForceApplyResources = "";
      valueListItem2.DataValue = resources.GetString("resource.DataValue1");
      resources.ApplyResources(valueListItem2, "valueListItem2");
      valueListItem2.ForceApplyResources = "";
      valueListItem3.DataValue = resources.GetString("resource.DataValue2");
      resources.ApplyResources(valueListItem3, "valueListItem3");
      valueListItem3.ForceApplyResources = "";
      this.uosSection1DElementSize.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3});
      resources.ApplyResources(this.uosSection1DElementSize, "uosSection1DElementSize");
      this.uosSection1DElementSize.Name = "uosSection1DElementSize";
      this.uosSection1DElementSize.ValueChanged += new System.EventHandler(this._UpdateDrawingPropertiesConstGeometrie);
      // 
      // cbxDrawBoundarysOfMacLocal
      // 
      resources.ApplyResources(this.cbxDrawBoundarysOfMacLocal, "cbxDrawBoundarysOfMacLocal");
      this.cbxDrawBoundarysOfMacLocal.Name = "cbxDrawBoundarysOfMacLocal";
      this.cbxDrawBoundarysOfMacLocal.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDrawMacroBoundElements
      // 
      resources.ApplyResources(this.cbxDrawMacroBoundElements, "cbxDrawMacroBoundElements");
      this.cbxDrawMacroBoundElements.Name = "cbxDrawMacroBoundElements";
      this.cbxDrawMacroBoundElements.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDrawMacroElements
      // 
      resources.ApplyResources(this.cbxDrawMacroElements, "cbxDrawMacroElements");
      this.cbxDrawMacroElements.Name = "cbxDrawMacroElements";
      this.cbxDrawMacroElements.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxMacroDrawSectionViewSymbols
      // 
      resources.ApplyResources(this.cbxMacroDrawSectionViewSymbols, "cbxMacroDrawSectionViewSymbols");
      this.cbxMacroDrawSectionViewSymbols.Name = "cbxMacroDrawSectionViewSymbols";
      // 
      // ucbObjectColors_V3D
      // 
      resources.ApplyResources(this.ucbObjectColors_V3D, "ucbObjectColors_V3D");
      this.ucbObjectColors_V3D.Name = "ucbObjectColors_V3D";
      // 
      // ultraExpandableGroupBoxPSI_CAD_VIEW
      // 
      this.ultraExpandableGroupBoxPSI_CAD_VIEW.Controls.Add(this.ultraExpandableGroupBoxPanelPSI_CAD_VIEW);
      resources.ApplyResources(this.ultraExpandableGroupBoxPSI_CAD_VIEW, "ultraExpandableGroupBoxPSI_CAD_VIEW");
      this.ultraExpandableGroupBoxPSI_CAD_VIEW.Expanded = false;
      this.ultraExpandableGroupBoxPSI_CAD_VIEW.ExpandedSize = new System.Drawing.Size(239, 90);
      this.ultraExpandableGroupBoxPSI_CAD_VIEW.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
      this.ultraExpandableGroupBoxPSI_CAD_VIEW.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
      this.ultraExpandableGroupBoxPSI_CAD_VIEW.Name = "ultraExpandableGroupBoxPSI_CAD_VIEW";
      this.ultraExpandableGroupBoxPSI_CAD_VIEW.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
      // 
      // ultraExpandableGroupBoxPanelPSI_CAD_VIEW
      // 
      this.ultraExpandableGroupBoxPanelPSI_CAD_VIEW.Controls.Add(this.ultraButtonPrintOutSetup);
      this.ultraExpandableGroupBoxPanelPSI_CAD_VIEW.Controls.Add(this.ultraButtonPrintOut);
      resources.ApplyResources(this.ultraExpandableGroupBoxPanelPSI_CAD_VIEW, "ultraExpandableGroupBoxPanelPSI_CAD_VIEW");
      this.ultraExpandableGroupBoxPanelPSI_CAD_VIEW.Name = "ultraExpandableGroupBoxPanelPSI_CAD_VIEW";
      // 
      // ultraButtonPrintOutSetup
      // 
      resources.ApplyResources(this.ultraButtonPrintOutSetup, "ultraButtonPrintOutSetup");
      this.ultraButtonPrintOutSetup.Name = "ultraButtonPrintOutSetup";
      this.ultraButtonPrintOutSetup.Click += new System.EventHandler(this._PrintPreviewCad);
      // 
      // ultraButtonPrintOut
      // 
      resources.ApplyResources(this.ultraButtonPrintOut, "ultraButtonPrintOut");
      this.ultraButtonPrintOut.Name = "ultraButtonPrintOut";
      this.ultraButtonPrintOut.Click += new System.EventHandler(this._ActiveRefreshCad);
      // 
      // ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW
      // 
      this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW.Controls.Add(this.ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW);
      resources.ApplyResources(this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW, "ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW");
      this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW.Expanded = false;
      this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW.ExpandedSize = new System.Drawing.Size(239, 60);
      this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
      this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
      this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW.Name = "ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW";
      this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
      // 
      // ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW
      // 
      this.ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW.Controls.Add(this.ubPostCalcCalcProtokol);
      resources.ApplyResources(this.ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW, "ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW");
      this.ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW.Name = "ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW";
      // 
      // ubPostCalcCalcProtokol
      // 
      resources.ApplyResources(this.ubPostCalcCalcProtokol, "ubPostCalcCalcProtokol");
      this.ubPostCalcCalcProtokol.Name = "ubPostCalcCalcProtokol";
      this.ubPostCalcCalcProtokol.Click += new System.EventHandler(this._UpdateDrawingPropertiesProtocolPost_ClikEventHandler);
      // 
      // ultraExpandableGroupBoxPSI_RENDERING
      // 
      this.ultraExpandableGroupBoxPSI_RENDERING.Controls.Add(this.ultraExpandableGroupBoxPanelPSI_RENDERING);
      resources.ApplyResources(this.ultraExpandableGroupBoxPSI_RENDERING, "ultraExpandableGroupBoxPSI_RENDERING");
      this.ultraExpandableGroupBoxPSI_RENDERING.ExpandedSize = new System.Drawing.Size(239, 419);
      this.ultraExpandableGroupBoxPSI_RENDERING.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
      this.ultraExpandableGroupBoxPSI_RENDERING.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
      this.ultraExpandableGroupBoxPSI_RENDERING.Name = "ultraExpandableGroupBoxPSI_RENDERING";
      this.ultraExpandableGroupBoxPSI_RENDERING.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
      // 
      // ultraExpandableGroupBoxPanelPSI_RENDERING
      // 
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxShowBoundaryLegend);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxDrawPlot);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxDrawColorBar);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxDrawSector);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxDrawUValueAreaElements);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.ucbPerspectiveViewDirectionOptions_V3D);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxDrawCollisionSolids);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxDrawHoleElements);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxDrawLegend);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxDrawCoordinateSystem);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.uliIsotherms);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.geIsotherms);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.uliIsotherms2);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.uliFillColorTransparente);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.geExTransparency);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.uliRepresentationMode);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.uosRepresentationMode);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxDisplayIsotherms);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxQualityFEMColored);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxShowPsiFeLinesColored);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Controls.Add(this.cbxDrawBoundary);
      resources.ApplyResources(this.ultraExpandableGroupBoxPanelPSI_RENDERING, "ultraExpandableGroupBoxPanelPSI_RENDERING");
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.Name = "ultraExpandableGroupBoxPanelPSI_RENDERING";
      // 
      // cbxShowBoundaryLegend
      // 
      resources.ApplyResources(this.cbxShowBoundaryLegend, "cbxShowBoundaryLegend");
      this.cbxShowBoundaryLegend.Name = "cbxShowBoundaryLegend";
      this.cbxShowBoundaryLegend.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDrawPlot
      // 
      resources.ApplyResources(this.cbxDrawPlot, "cbxDrawPlot");
      this.cbxDrawPlot.Name = "cbxDrawPlot";
      this.cbxDrawPlot.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDrawColorBar
      // 
      resources.ApplyResources(this.cbxDrawColorBar, "cbxDrawColorBar");
      this.cbxDrawColorBar.Name = "cbxDrawColorBar";
      this.cbxDrawColorBar.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDrawSector
      // 
      resources.ApplyResources(this.cbxDrawSector, "cbxDrawSector");
      this.cbxDrawSector.Name = "cbxDrawSector";
      this.cbxDrawSector.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDrawUValueAreaElements
      // 
      resources.ApplyResources(this.cbxDrawUValueAreaElements, "cbxDrawUValueAreaElements");
      this.cbxDrawUValueAreaElements.Name = "cbxDrawUValueAreaElements";
      this.cbxDrawUValueAreaElements.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // ucbPerspectiveViewDirectionOptions_V3D
      // 
      resources.ApplyResources(this.ucbPerspectiveViewDirectionOptions_V3D, "ucbPerspectiveViewDirectionOptions_V3D");
      appearance1.BackColor = System.Drawing.Color.Transparent;
      appearance1.BackColorDisabled = System.Drawing.Color.Transparent;
      this.ucbPerspectiveViewDirectionOptions_V3D.Appearance = appearance1;
      this.ucbPerspectiveViewDirectionOptions_V3D.Name = "ucbPerspectiveViewDirectionOptions_V3D";
      this.ucbPerspectiveViewDirectionOptions_V3D.Click += new System.EventHandler(this._UpdateDrawingPropertiesPersViewDir_ClikEventHandler);
      // 
      // cbxDrawCollisionSolids
      // 
      resources.ApplyResources(this.cbxDrawCollisionSolids, "cbxDrawCollisionSolids");
      this.cbxDrawCollisionSolids.Name = "cbxDrawCollisionSolids";
      this.cbxDrawCollisionSolids.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDrawHoleElements
      // 
      resources.ApplyResources(this.cbxDrawHoleElements, "cbxDrawHoleElements");
      this.cbxDrawHoleElements.Name = "cbxDrawHoleElements";
      this.cbxDrawHoleElements.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDrawLegend
      // 
      resources.ApplyResources(this.cbxDrawLegend, "cbxDrawLegend");
      this.cbxDrawLegend.Name = "cbxDrawLegend";
      this.cbxDrawLegend.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDrawCoordinateSystem
      // 
      resources.ApplyResources(this.cbxDrawCoordinateSystem, "cbxDrawCoordinateSystem");
      this.cbxDrawCoordinateSystem.Name = "cbxDrawCoordinateSystem";
      this.cbxDrawCoordinateSystem.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // uliIsotherms
      // 
      resources.ApplyResources(appearance2, "appearance2");
      this.uliIsotherms.Appearance = appearance2;
      resources.ApplyResources(this.uliIsotherms, "uliIsotherms");
      this.uliIsotherms.Name = "uliIsotherms";
      // 
      // geIsotherms
      // 
      this.geIsotherms.BackColor = System.Drawing.Color.Transparent;
      this.geIsotherms.DecimalPlaces = 2;
      this.geIsotherms.LabelWidth = 40;
      resources.ApplyResources(this.geIsotherms, "geIsotherms");
      this.geIsotherms.MaxValue = 1000;
      this.geIsotherms.Name = "geIsotherms";
      this.geIsotherms.Value = 1;
      this.geIsotherms.ValueChanging += new System.EventHandler(this._UpdateDrawingPropertiesIsoDistance_ValueChanged);
      this.geIsotherms.ValueChanged += new System.EventHandler(this._UpdateDrawingPropertiesIsoDistance_ClikEventHandler);
      // 
      // uliIsotherms2
      // 
      resources.ApplyResources(appearance3, "appearance3");
      this.uliIsotherms2.Appearance = appearance3;
      resources.ApplyResources(this.uliIsotherms2, "uliIsotherms2");
      this.uliIsotherms2.Name = "uliIsotherms2";
      // 
      // uliFillColorTransparente
      // 
      resources.ApplyResources(appearance4, "appearance4");
      this.uliFillColorTransparente.Appearance = appearance4;
      resources.ApplyResources(this.uliFillColorTransparente, "uliFillColorTransparente");
      this.uliFillColorTransparente.Name = "uliFillColorTransparente";
      // 
      // geExTransparency
      // 
      resources.ApplyResources(this.geExTransparency, "geExTransparency");
      this.geExTransparency.MaxValue = 100;
      this.geExTransparency.MinValue = 10;
      this.geExTransparency.Name = "geExTransparency";
      this.geExTransparency.Value = 10;
      this.geExTransparency.ValueObject = 10;
      this.geExTransparency.ValueChanged += new System.EventHandler(this._UpdateDrawingPropertiesTransparency_ValueChanged);
      this.geExTransparency.MouseUp += new System.Windows.Forms.MouseEventHandler(this._UpdateDrawingPropertiesMouseUp);
      // 
      // uliRepresentationMode
      // 
      resources.ApplyResources(appearance5, "appearance5");
      this.uliRepresentationMode.Appearance = appearance5;
      resources.ApplyResources(this.uliRepresentationMode, "uliRepresentationMode");
      this.uliRepresentationMode.Name = "uliRepresentationMode";
      // 
      // uosRepresentationMode
      // 
      resources.ApplyResources(this.uosRepresentationMode, "uosRepresentationMode");
      this.uosRepresentationMode.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007;
      valueListItem4.DataValue = resources.GetString("resource.DataValue3");
      resources.ApplyResources(valueListItem4, "valueListItem4");
      valueListItem4.ForceApplyResources = "";
      valueListItem5.DataValue = resources.GetString("resource.DataValue1");
      resources.ApplyResources(valueListItem5, "valueListItem5");
      valueListItem5.ForceApplyResources = "";
      valueListItem6.DataValue = resources.GetString("resource.DataValue4");
      resources.ApplyResources(valueListItem6, "valueListItem6");
      valueListItem6.ForceApplyResources = "";
      valueListItem7.DataValue = resources.GetString("resource.DataValue4");
      resources.ApplyResources(valueListItem7, "valueListItem7");
      valueListItem7.ForceApplyResources = "";
      valueListItem8.DataValue = resources.GetString("resource.DataValue5");
      this.uosRepresentationMode.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem4,
            valueListItem5,
            valueListItem6,
            valueListItem7,
            valueListItem8});
      this.uosRepresentationMode.Name = "uosRepresentationMode";
      this.uosRepresentationMode.SelectionChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDisplayIsotherms
      // 
      resources.ApplyResources(this.cbxDisplayIsotherms, "cbxDisplayIsotherms");
      this.cbxDisplayIsotherms.Name = "cbxDisplayIsotherms";
      this.cbxDisplayIsotherms.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxQualityFEMColored
      // 
      resources.ApplyResources(this.cbxQualityFEMColored, "cbxQualityFEMColored");
      this.cbxQualityFEMColored.Name = "cbxQualityFEMColored";
      this.cbxQualityFEMColored.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxShowPsiFeLinesColored
      // 
      resources.ApplyResources(this.cbxShowPsiFeLinesColored, "cbxShowPsiFeLinesColored");
      this.cbxShowPsiFeLinesColored.Name = "cbxShowPsiFeLinesColored";
      this.cbxShowPsiFeLinesColored.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // cbxDrawBoundary
      // 
      resources.ApplyResources(this.cbxDrawBoundary, "cbxDrawBoundary");
      this.cbxDrawBoundary.Name = "cbxDrawBoundary";
      this.cbxDrawBoundary.CheckedChanged += new System.EventHandler(this._UpdateDrawingProperties);
      // 
      // ultraExpandableGroupBoxPSI_CALCULATE
      // 
      this.ultraExpandableGroupBoxPSI_CALCULATE.Controls.Add(this.ultraExpandableGroupBoxPanelPSI_CALCULATE);
      resources.ApplyResources(this.ultraExpandableGroupBoxPSI_CALCULATE, "ultraExpandableGroupBoxPSI_CALCULATE");
      this.ultraExpandableGroupBoxPSI_CALCULATE.Expanded = false;
      this.ultraExpandableGroupBoxPSI_CALCULATE.ExpandedSize = new System.Drawing.Size(239, 155);
      this.ultraExpandableGroupBoxPSI_CALCULATE.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
      this.ultraExpandableGroupBoxPSI_CALCULATE.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
      this.ultraExpandableGroupBoxPSI_CALCULATE.Name = "ultraExpandableGroupBoxPSI_CALCULATE";
      this.ultraExpandableGroupBoxPSI_CALCULATE.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
      // 
      // ultraExpandableGroupBoxPanelPSI_CALCULATE
      // 
      this.ultraExpandableGroupBoxPanelPSI_CALCULATE.Controls.Add(this.uliFemSize);
      this.ultraExpandableGroupBoxPanelPSI_CALCULATE.Controls.Add(this.neFemSize);
      this.ultraExpandableGroupBoxPanelPSI_CALCULATE.Controls.Add(this.ultraButtonCalcExOptions);
      this.ultraExpandableGroupBoxPanelPSI_CALCULATE.Controls.Add(this.ultraGroupBoxCalc);
      resources.ApplyResources(this.ultraExpandableGroupBoxPanelPSI_CALCULATE, "ultraExpandableGroupBoxPanelPSI_CALCULATE");
      this.ultraExpandableGroupBoxPanelPSI_CALCULATE.Name = "ultraExpandableGroupBoxPanelPSI_CALCULATE";
      // 
      // uliFemSize
      // 
      resources.ApplyResources(appearance6, "appearance6");
      this.uliFemSize.Appearance = appearance6;
      resources.ApplyResources(this.uliFemSize, "uliFemSize");
      this.uliFemSize.Name = "uliFemSize";
      // 
      // neFemSize
      // 
      this.neFemSize.BackColor = System.Drawing.Color.Transparent;
      this.neFemSize.DecimalPlaces = 4;
      this.neFemSize.LabelWidth = 30;
      resources.ApplyResources(this.neFemSize, "neFemSize");
      this.neFemSize.MaxValue = 10;
      this.neFemSize.Name = "neFemSize";
      this.neFemSize.Value = 1;
      this.neFemSize.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Double;
      this.neFemSize.ValueChanged += new System.EventHandler(this._UpdateDrawingPropertiesCalcParam);
      // 
      // ultraButtonCalcExOptions
      // 
      resources.ApplyResources(this.ultraButtonCalcExOptions, "ultraButtonCalcExOptions");
      this.ultraButtonCalcExOptions.Name = "ultraButtonCalcExOptions";
      this.ultraButtonCalcExOptions.Click += new System.EventHandler(this._UpdateDrawingPropertiesCalcParam_ClikEventHandler);
      // 
      // ultraGroupBoxCalc
      // 
      resources.ApplyResources(this.ultraGroupBoxCalc, "ultraGroupBoxCalc");
      this.ultraGroupBoxCalc.Controls.Add(this.ultraOptionSetPsiModelCalculation);
      this.ultraGroupBoxCalc.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
      this.ultraGroupBoxCalc.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
      this.ultraGroupBoxCalc.Name = "ultraGroupBoxCalc";
      this.ultraGroupBoxCalc.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
      // 
      // ultraOptionSetPsiModelCalculation
      // 
      this.ultraOptionSetPsiModelCalculation.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
      valueListItem9.DataValue = resources.GetString("resource.DataValue6");
      resources.ApplyResources(valueListItem9, "valueListItem9");
      valueListItem9.ForceApplyResources = "";
      valueListItem10.DataValue = resources.GetString("resource.DataValue7");
      resources.ApplyResources(valueListItem10, "valueListItem10");
      valueListItem10.ForceApplyResources = "";
      this.ultraOptionSetPsiModelCalculation.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem9,
            valueListItem10});
      resources.ApplyResources(this.ultraOptionSetPsiModelCalculation, "ultraOptionSetPsiModelCalculation");
      this.ultraOptionSetPsiModelCalculation.Name = "ultraOptionSetPsiModelCalculation";
      this.ultraOptionSetPsiModelCalculation.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
      this.ultraOptionSetPsiModelCalculation.ValueChanged += new System.EventHandler(this._UpdateDrawingPropertiesValueChanged1);
      // 
      // ultraExpandableGroupBoxPSI_REMARKS
      // 
      this.ultraExpandableGroupBoxPSI_REMARKS.Controls.Add(this.ultraExpandableGroupBoxPanelREMARKS);
      resources.ApplyResources(this.ultraExpandableGroupBoxPSI_REMARKS, "ultraExpandableGroupBoxPSI_REMARKS");
      this.ultraExpandableGroupBoxPSI_REMARKS.Expanded = false;
      this.ultraExpandableGroupBoxPSI_REMARKS.ExpandedSize = new System.Drawing.Size(239, 130);
      this.ultraExpandableGroupBoxPSI_REMARKS.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
      this.ultraExpandableGroupBoxPSI_REMARKS.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
      this.ultraExpandableGroupBoxPSI_REMARKS.Name = "ultraExpandableGroupBoxPSI_REMARKS";
      this.ultraExpandableGroupBoxPSI_REMARKS.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
      // 
      // ultraExpandableGroupBoxPanelREMARKS
      // 
      this.ultraExpandableGroupBoxPanelREMARKS.Controls.Add(this.uteDrawingRemark4);
      this.ultraExpandableGroupBoxPanelREMARKS.Controls.Add(this.uteDrawingRemark3);
      this.ultraExpandableGroupBoxPanelREMARKS.Controls.Add(this.uteDrawingRemark2);
      this.ultraExpandableGroupBoxPanelREMARKS.Controls.Add(this.uteDrawingRemark);
      resources.ApplyResources(this.ultraExpandableGroupBoxPanelREMARKS, "ultraExpandableGroupBoxPanelREMARKS");
      this.ultraExpandableGroupBoxPanelREMARKS.Name = "ultraExpandableGroupBoxPanelREMARKS";
      // 
      // uteDrawingRemark4
      // 
      resources.ApplyResources(this.uteDrawingRemark4, "uteDrawingRemark4");
      this.uteDrawingRemark4.Name = "uteDrawingRemark4";
      // 
      // uteDrawingRemark3
      // 
      resources.ApplyResources(this.uteDrawingRemark3, "uteDrawingRemark3");
      this.uteDrawingRemark3.Name = "uteDrawingRemark3";
      // 
      // uteDrawingRemark2
      // 
      resources.ApplyResources(this.uteDrawingRemark2, "uteDrawingRemark2");
      this.uteDrawingRemark2.Name = "uteDrawingRemark2";
      // 
      // uteDrawingRemark
      // 
      resources.ApplyResources(this.uteDrawingRemark, "uteDrawingRemark");
      this.uteDrawingRemark.Name = "uteDrawingRemark";
      // 
      // ultraExpandableGroupBoxPSI_INFO
      // 
      this.ultraExpandableGroupBoxPSI_INFO.Controls.Add(this.ultraExpandableGroupBoxPanelPSI_INFO);
      resources.ApplyResources(this.ultraExpandableGroupBoxPSI_INFO, "ultraExpandableGroupBoxPSI_INFO");
      this.ultraExpandableGroupBoxPSI_INFO.Expanded = false;
      this.ultraExpandableGroupBoxPSI_INFO.ExpandedSize = new System.Drawing.Size(239, 90);
      this.ultraExpandableGroupBoxPSI_INFO.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
      this.ultraExpandableGroupBoxPSI_INFO.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
      this.ultraExpandableGroupBoxPSI_INFO.Name = "ultraExpandableGroupBoxPSI_INFO";
      this.ultraExpandableGroupBoxPSI_INFO.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
      // 
      // ultraExpandableGroupBoxPanelPSI_INFO
      // 
      this.ultraExpandableGroupBoxPanelPSI_INFO.Controls.Add(this.uteInfoGeneName1);
      this.ultraExpandableGroupBoxPanelPSI_INFO.Controls.Add(this.uteInfomGeneNumber);
      this.ultraExpandableGroupBoxPanelPSI_INFO.Controls.Add(this.ultraLabel7);
      this.ultraExpandableGroupBoxPanelPSI_INFO.Controls.Add(this.ultraLabel8);
      resources.ApplyResources(this.ultraExpandableGroupBoxPanelPSI_INFO, "ultraExpandableGroupBoxPanelPSI_INFO");
      this.ultraExpandableGroupBoxPanelPSI_INFO.Name = "ultraExpandableGroupBoxPanelPSI_INFO";
      // 
      // uteInfoGeneName1
      // 
      resources.ApplyResources(this.uteInfoGeneName1, "uteInfoGeneName1");
      this.uteInfoGeneName1.Name = "uteInfoGeneName1";
      // 
      // uteInfomGeneNumber
      // 
      resources.ApplyResources(this.uteInfomGeneNumber, "uteInfomGeneNumber");
      this.uteInfomGeneNumber.Name = "uteInfomGeneNumber";
      // 
      // ultraLabel7
      // 
      resources.ApplyResources(appearance7, "appearance7");
      this.ultraLabel7.Appearance = appearance7;
      resources.ApplyResources(this.ultraLabel7, "ultraLabel7");
      this.ultraLabel7.Name = "ultraLabel7";
      // 
      // ultraLabel8
      // 
      resources.ApplyResources(appearance8, "appearance8");
      this.ultraLabel8.Appearance = appearance8;
      resources.ApplyResources(this.ultraLabel8, "ultraLabel8");
      this.ultraLabel8.Name = "ultraLabel8";
      // 
      // listLabel1
      // 
      this.listLabel1.AutoPrinterSettingsStream = null;
      this.listLabel1.AutoProjectStream = null;
      this.listLabel1.DataBindingMode = combit.ListLabel23.DataBindingMode.DelayLoad;
      this.listLabel1.DrilldownAvailable = true;
      this.listLabel1.EMFResolution = 100;
      this.listLabel1.FileRepository = null;
      this.listLabel1.LockNextChar = (char)8288;
      this.listLabel1.MaxRTFVersion = ((ushort)(65280));
      this.listLabel1.PhantomSpace = (char)8203;
      this.listLabel1.PreviewControl = null;
      this.listLabel1.Unit = combit.ListLabel23.LlUnits.Millimeter;
      this.listLabel1.UseHardwareCopiesForLabels = false;
      this.listLabel1.UseTableSchemaForDesignMode = false;
      // 
      // PsiTherm3DMainCrtl
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.BackColor = System.Drawing.Color.Transparent;
      this.Controls.Add(this.ultraPanel1);
      this.Name = "PsiTherm3DMainCrtl";
      this.ultraPanel1.ClientArea.ResumeLayout(false);
      this.ultraPanel1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_V3D)).EndInit();
      this.ultraExpandableGroupBoxPSI_V3D.ResumeLayout(false);
      this.ultraExpandableGroupBoxPanelPSI_V3D.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3D)).EndInit();
      this.ultraGroupBox3D.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawMacroElementSolids)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.uosSection1DElementSize)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawBoundarysOfMacLocal)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawMacroBoundElements)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawMacroElements)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxMacroDrawSectionViewSymbols)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_CAD_VIEW)).EndInit();
      this.ultraExpandableGroupBoxPSI_CAD_VIEW.ResumeLayout(false);
      this.ultraExpandableGroupBoxPanelPSI_CAD_VIEW.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW)).EndInit();
      this.ultraExpandableGroupBoxPSI_CONFIGURATION_VIEW.ResumeLayout(false);
      this.ultraExpandableGroupBoxPanelPSI_CONFIGURATION_VIEW.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_RENDERING)).EndInit();
      this.ultraExpandableGroupBoxPSI_RENDERING.ResumeLayout(false);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.ResumeLayout(false);
      this.ultraExpandableGroupBoxPanelPSI_RENDERING.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.cbxShowBoundaryLegend)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawPlot)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawColorBar)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawSector)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawUValueAreaElements)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawCollisionSolids)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawHoleElements)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawLegend)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawCoordinateSystem)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.geIsotherms)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.geExTransparency)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.uosRepresentationMode)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDisplayIsotherms)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxQualityFEMColored)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxShowPsiFeLinesColored)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.cbxDrawBoundary)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_CALCULATE)).EndInit();
      this.ultraExpandableGroupBoxPSI_CALCULATE.ResumeLayout(false);
      this.ultraExpandableGroupBoxPanelPSI_CALCULATE.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.neFemSize)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxCalc)).EndInit();
      this.ultraGroupBoxCalc.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.ultraOptionSetPsiModelCalculation)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_REMARKS)).EndInit();
      this.ultraExpandableGroupBoxPSI_REMARKS.ResumeLayout(false);
      this.ultraExpandableGroupBoxPanelREMARKS.ResumeLayout(false);
      this.ultraExpandableGroupBoxPanelREMARKS.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.uteDrawingRemark4)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.uteDrawingRemark3)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.uteDrawingRemark2)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.uteDrawingRemark)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBoxPSI_INFO)).EndInit();
      this.ultraExpandableGroupBoxPSI_INFO.ResumeLayout(false);
      this.ultraExpandableGroupBoxPanelPSI_INFO.ResumeLayout(false);
      this.ultraExpandableGroupBoxPanelPSI_INFO.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.uteInfoGeneName1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.uteInfomGeneNumber)).EndInit();
      this.ResumeLayout(false);

    }
    #endregion Windows Form Designer generated code




  }
}
