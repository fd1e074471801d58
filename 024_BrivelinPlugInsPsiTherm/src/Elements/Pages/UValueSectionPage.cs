/*
 * Edits the properties of a U-value section in a dialog page: its lettering, a reference length,
 * an fx factor picked from PsiTherm.Boundary4108Table.Fxlist, an optional free U-value, and a
 * Glaser diagram built from the section's layers. UpdateDialogData copies values between the
 * UValueSectionProperties in Data and the controls, in the direction its flag chooses. While it
 * writes the controls it sets updatingDialogData, and the change handlers then return early
 * instead of reporting a page change. The calculate button runs the parent element's Calc and then
 * refreshes the controls and the diagram. The length button pushes measuring tools onto the active
 * document's tool stack, and ToolFinishedHandler later writes the measured length back.
 * CountOverlayChecked limits some actions according to PsiTherm.AllowedModulesInt.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyCore.Tools;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.CyCore.Measurement;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.Tools;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm.Elements.Pages
{
  /// <summary>
  /// Do your UI stuff here. For display of measures and properties.
  /// </summary>
  public class UValueSectionPage : CyUserDialogPage
  {
    /// <summary>
    /// Constructor, which sets the UI controls content
    /// </summary>
#region Constructor
    public UValueSectionPage()
    {
      //Needed by the desginer:
      InitializeComponent();
    }
#endregion Constructor

    /// <summary>
    /// Back color of lengthEdit as captured in OnInitDialogPage; UpdateDialogData restores it after
    /// a zero length has been shown in yellow.
    /// </summary>
    private Color backColor;

    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.TextBox txtLettering;
    private Infragistics.Win.Misc.UltraButton modulUButton;
    /// <summary>
    /// Glaser diagram, rebuilt from the layer list by InitGlaserCtrl followed by UpdateGlaserCtrl.
    /// </summary>
    private Glaserdiagramm.GlaserControl glaserControl1;
    private Infragistics.Win.Misc.UltraGroupBox glaserDiagramGroupBox;
    private Infragistics.Win.Misc.UltraLabel lblEditable;
    private Infragistics.Win.Misc.UltraGroupBox lengthControlGroupBox;
    private Infragistics.Win.Misc.UltraButton intModButton;
    private Infragistics.Win.Misc.UltraLabel lblLenght;
    private Brivelin.CyGUI.Controls.NumericEditor lengthEdit;
    private Brivelin.CyGUI.Controls.NumericEditor fxValueEdit;
    private Infragistics.Win.Misc.UltraLabel ultraLabel3;
    private Infragistics.Win.Misc.UltraGroupBox fxFactorGroupBox;
    /// <summary>
    /// The designer's items are replaced in OnInitDialogPage, so item positions follow the order of
    /// Fxlist.
    /// </summary>
    private System.Windows.Forms.ComboBox fxOptionControl;
    private Infragistics.Win.UltraWinEditors.UltraCheckEditor checkEditFxU;
    private Brivelin.CyGUI.Controls.NumericEditor editUValue;
    private Infragistics.Win.Misc.UltraLabel ultraLabel2;
    private Infragistics.Win.Misc.UltraButton lengthIncludedButton;


    #region Events

    private void HandleCountOverboard( object sender, EventArgs e )
    {
    }

    private void HandlePressureLoadOptionChanged( object sender, EventArgs e )
    {
      // Writes to controls made by UpdateDialogData must not count as user edits.
      if ( updatingDialogData )
      {
        return;
      }

      // In a limited edition the free U-value box is forced back off and the page is not marked
      // changed.
      if ( CountOverlayChecked( true ) )
      {
        // The previous flag value is restored rather than cleared, so an update already in
        // progress keeps its guard.
        bool b = updatingDialogData;

        updatingDialogData = true;
        checkEditFxU.Checked = false;
        updatingDialogData = b;

        return;
      }

      OnDialogPageChanged( sender, e );
    }

    private void PreviewPropertiesChanged( object sender, PropertiesPreviewEventArgs e )
    {
      // Preview changes affect data that has no control on this page, so they are passed on as
      // non-visual changes.
      OnNonVisualParamChanged( sender, e );
    }

    private void PreviewPropertiesApplied( object sender, PropertiesPreviewEventArgs e )
    {
      OnNonVisualParamChanged( sender, e );
    }

    #endregion Events

    /// <summary>
    /// This method is automatically called before the dialog is first shown. Check he e.PageToBeDisplaed
    /// if you like to check if the data you expect is correct.
    /// </summary>
    protected override void OnInitDialogPage( object sender, CyInitDialogEventArgs e )
    {
      // The page is disabled for calculation when the parent element has no foil, since
      // CalculateUValue needs the element.
      UValueSectionElement el = Data.Parent as UValueSectionElement;

      if ( null != el )
      {
        //Outline ist not drawn or,if selected cant be deleted
        if ( ( el.Foil == null ) )
        {
          modulUButton.Enabled = false;
        }
      }

      // Passing false performs the edition check without showing the not-available message.
      if ( CountOverlayChecked( false ) )
      {
        checkEditFxU.Checked = false;
      }

      // Entries with Id 0 or above show "ShortName LongName" and negative Ids show only LongName.
      // UpdateDialogData selects items by entry.ComboIndex, so ComboIndex must equal the entry's
      // position in Fxlist.
      fxOptionControl.Items.Clear();

      foreach ( BoundaryFxEntry item in PsiTherm.Boundary4108Table.Fxlist )
      {
        if ( (item.Id >= 0) )
        {
      	  Int32 iIndex = fxOptionControl.Items.Add( String.Format( "{0} {1}", item.ShortName, item.LongName ) );
        }
        else
        {
          fxOptionControl.Items.Add( item.LongName );
        }
      }

      // Read here, once per dialog, before UpdateDialogData can paint the field yellow.
      backColor = lengthEdit.BackColor;

      base.OnInitDialogPage( sender, e );
    }


    /// <summary>
    /// Clears the diagram and writes fixed Tau and Dunst period values. These are constants and do
    /// not come from the section's properties.
    /// </summary>
    private void InitGlaserCtrl()
    {
      glaserControl1.Clear();

      glaserControl1.Dunst_Dauer = 2160;
      glaserControl1.Dunst_Feucht_Aussen = 70;
      glaserControl1.Dunst_Feucht_Innen = 70;
      glaserControl1.Dunst_Temp_Aussen = 12;
      glaserControl1.Dunst_Temp_Dach = 20;
      glaserControl1.Dunst_Temp_Dach_Ja = 0;
      glaserControl1.Dunst_Temp_Innen = 12;
      glaserControl1.Tau_Dauer = 1440;
      glaserControl1.Tau_Feucht_Aussen = 80;
      glaserControl1.Tau_Feucht_Innen = 50;
      glaserControl1.Tau_Temp_Aussen = -10;
      glaserControl1.Tau_Temp_Innen = 20;
    }

    /// <summary>
    /// Callers run InitGlaserCtrl first, which clears the control before these layers are added.
    /// </summary>
    private void UpdateGlaserCtrl()
    {
      UValueSectionProperties p = this.Data as UValueSectionProperties;

      if ( null == p )
        return;

      glaserControl1.RSE = (Single) p.Rse;
      glaserControl1.RSI = (Single) p.Rsi;

      Int32 iCount = 0;
      // Layers are numbered from 1 in list order, and each layer passes its material data and
      // thickness as Single values.
      foreach ( UValueSectionLayer l in p.LayerList )
      {
        iCount++;
        glaserControl1.Add( iCount, l.Material.Name, (Single) l.Material.RawDensity, (Single) l.Thickness, (Single) l.Material.ThermalConductivity, (Single) l.Material.DiffusionResistanceMin, (Single) l.Material.DiffusionResistanceMax, 0 );
      }
      
      // Redraws the diagram once after all layers have been added.
      glaserControl1.Aktualisieren();
    }

    #region Formular Modification Method

    private void pressureForceOptionControl_SelectedIndexChanged( object sender, EventArgs e )
    {
      if ( updatingDialogData )
      {
        return;
      }
      // Set here so that reverting SelectedIndex below does not re-enter this handler.
      updatingDialogData = true;

      try
      {
        UValueSectionProperties p = this.Data as UValueSectionProperties;
        if ( p.FxTypeIndex != fxOptionControl.SelectedIndex )
        {
          // An option whose entry has Id -1 cannot be left. For example, if stored index 2 maps to
          // Id -1 and the user picks 4, a message is shown, the combo goes back to 2 and p is
          // unchanged.
          BoundaryFxEntry entro = PsiTherm.Boundary4108Table.Fxlist.Find( delegate( BoundaryFxEntry entry ) { return entry.ComboIndex == p.FxTypeIndex; } );
          if ( null != entro && entro.Id == -1 )
          {
            String s1 = ResourceHelper.GetString( "strUValueModulNoEditAllowed" );
            String caption = this.Text;
            System.Windows.Forms.MessageBox.Show( s1, caption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk );

            fxOptionControl.SelectedIndex = entro.ComboIndex;
            return;
          }

					BoundaryFxEntry entre = PsiTherm.Boundary4108Table.Fxlist.Find( delegate( BoundaryFxEntry entry ) { return entry.ComboIndex == fxOptionControl.SelectedIndex; } );
          // A position that matches no entry falls back to the first option.
          if ( null == entre )
          {
            p.FxTypeIndex = 0;
            fxOptionControl.SelectedIndex = 0;
          }
          else
          {
            p.FxTypeIndex = fxOptionControl.SelectedIndex;
          }

          // Cleared first because UpdateDialogData returns Error while the flag is set. The call
          // then refreshes the fx value and whether it is editable for the new option.
          updatingDialogData = false;
          UpdateDialogDataResult r = UpdateDialogData( false );
        }

        OnDialogPageChanged( sender, e );
      }
      catch
      {
        // alles andere ist eh egal
      }
      finally
      {
        // Runs on every path, including the early return after the message.
        updatingDialogData = false;
      }
    }
    #endregion Formular Modification Method

    /// <summary>
    /// Updates the content of UI controls.
    /// </summary>
    /// <param name="updateDialogData">True to transfer the UI content to the data, false to set the UI content from the data.</param>
    /// <returns>The result of the update, expresses hopefull whats wrong with the data (you have to check is the UI content has changed)</returns>
    protected override UpdateDialogDataResult UpdateDialogData( bool updateDialogData )
    {
      try
      {
        // Guards against re-entry: writing the controls below raises their change events.
        if ( updatingDialogData )
        {
          return UpdateDialogDataResult.Error;
        }

        UValueSectionProperties p = this.Data as UValueSectionProperties;
        if ( null == p )
          return UpdateDialogDataResult.NullPointerWarning;

        lengthEdit.Editable = true;
        lengthEdit.Enabled = true;

        UpdateDialogDataResult resul = UpdateDialogDataResult.Error;

        // The flag stays set while the controls are written so their change handlers return early.
        // If an exception is thrown the catch path resets it.
        updatingDialogData = true;

        // The Fxlist entry with Id 0 is the only option whose fx value is typed by the user.
        // entry.ComboIndex below needs such an entry; without one the exception path returns
        // Error.
        BoundaryFxEntry entry = PsiTherm.Boundary4108Table.Fxlist.Find( delegate( BoundaryFxEntry entry2 ) { return entry2.Id == 0; } );
        
        if ( !updateDialogData )
        {
          // transfer from element data to controls version
          txtLettering.Text = p.Lettering;
          lengthEdit.Value = p.UValueLenght;

          // With the Id 0 option the stored FxValue is shown; with any other option the value
          // comes from p.GetFx().
          BoundaryFxEntry selected = PsiTherm.Boundary4108Table.Fxlist.Find( delegate( BoundaryFxEntry entry2 ) { return entry2.ComboIndex == p.FxTypeIndex; } );
          if ( null != selected )
          {
            if ( selected.Id == 0 )
            {
          		fxValueEdit.Value = p.FxValue;
            }
            else
            {
              fxValueEdit.Value = p.GetFx();
            }
            fxOptionControl.SelectedIndex = selected.ComboIndex;
          }
          else
          {
						// A stored index that matches no entry shows the first option together
						// with the stored FxValue.
						fxOptionControl.SelectedIndex = 0;
						fxValueEdit.Value = p.FxValue;
          }

          checkEditFxU.Checked = p.IsFreeUValue;

          editUValue.Value = p.UValue;

          resul = UpdateDialogDataResult.UpdatedControlData;
        }
        else
        {
          // transfer from controls to element data
          p.Lettering = txtLettering.Text;
          p.UValueLenght = lengthEdit.Value;
          // Assigned first, so the comparison below checks the newly selected option.
          p.FxTypeIndex = fxOptionControl.SelectedIndex;

          if ( p.FxTypeIndex == entry.ComboIndex )
          {
            p.FxValue = fxValueEdit.Value;
          }
          else
          {
            p.FxValue = p.GetFx();
          }

          p.IsFreeUValue = checkEditFxU.Checked;
          // In computed mode the stored UValue is kept and the editor's value is ignored.
          if ( p.IsFreeUValue )
          {
            p.UValue = editUValue.Value;
          }

          resul = UpdateDialogDataResult.UpdatedFormData;
        }

        // Runs in both directions: only the Id 0 option lets the user type fx.
        if ( p.FxTypeIndex == entry.ComboIndex )
        {
          fxValueEdit.Editable = true;
        }
        else
        {
          fxValueEdit.Editable = false;
        }

        // Acts only when the visibility disagrees with the mode. For example, while the diagram is
        // visible and free mode turns on, Visible (true) equals IsFreeUValue (true), so the
        // diagram and the calculate button are hidden.
        if ( glaserDiagramGroupBox.Visible == p.IsFreeUValue )
        {
          glaserControl1.Visible = !p.IsFreeUValue;
          glaserDiagramGroupBox.Visible = !p.IsFreeUValue;
          modulUButton.Visible = !p.IsFreeUValue;

          if ( !p.IsFreeUValue )
          { // von frei eingabe zurück 
            // On returning to computed mode the U-value is recalculated, and it is written to the
            // editor only if CalcUValue reports success.
            if ( p.CalcUValue() )
            {
              // Wert schreiben
              editUValue.Value = p.UValue;
            }
          }
        }

        modulUButton.Visible = !p.IsFreeUValue;
        editUValue.Enabled = p.IsFreeUValue;

        // A length below 0.00001 counts as unset and is highlighted in yellow on both the label
        // and the editor.
        if ( p.UValueLenght < 0.00001 )
        {
          lblLenght.Appearance.BackColor = Color.Yellow;
          lengthEdit.BackColor = Color.Yellow;
        }
        else
        {
          lblLenght.Appearance.BackColor = backColor;
          lengthEdit.BackColor = backColor;
        }

        updatingDialogData = false;
        return resul;
      }
      catch ( Exception e )
      {
        // The flag must be cleared here as well, or every later update would return Error.
        updatingDialogData = false;
        Logging.Log( this, e.StackTrace, LoggingType.Error );
        return UpdateDialogDataResult.Error;
      }
    }

    #region Formular Modification Method

    /// <summary>
    /// Requires both the parent element and the properties. Calc runs first so that the following
    /// UpdateDialogData(false) shows its results, and then the diagram is rebuilt.
    /// </summary>
    private void CalculateUValue()
    {
      UValueSectionElement el = Data.Parent as UValueSectionElement;

      if ( null == el )
        return;

      UValueSectionProperties p = this.Data as UValueSectionProperties;

      if ( null == p )
        return;

      el.Calc( p );

      UpdateDialogData( false );
      InitGlaserCtrl();
      UpdateGlaserCtrl();
    }

    private void BtnCalculate_Clicked( Object sender, EventArgs e )
    {
      CalculateUValue();
    }

    #endregion Formular Modification Method

    /// <summary>
    /// This methos resizes the dialog page
    /// </summary>
    /// <param name="e">EVENT info</param>
    protected override void OnLayout( LayoutEventArgs e )
    {
      // Override the OnLayout method to resize the page.
      base.OnLayout( e );

      // Every layout pass rebuilds the Glaser diagram from the current layers.
      if ( !(Data is UValueSectionProperties) )
      {
        return;
      }

      InitGlaserCtrl();
      UpdateGlaserCtrl();

      if ( !(Data.Parent is UValueSectionElement) )
      {
        modulUButton.Enabled = false;
      }
    }

    private void ThangleUI_InitDialogPage( object sender, CyInitDialogEventArgs e )
    {
    }

    private void ThangleUI_FinishedDialogPage( object sender, CyFinishDialogEventArgs e )
    {
    }

    /// <summary>
    /// Checks whenever aout overlay is necessary - lite edition is limited in the usage of special press loads.
    /// </summary>
    /// <returns>true if the function is not available in the running edition</returns>
    private Boolean CountOverlayChecked(Boolean checkActive)
    {
      // A value of 0 means no limit. Values below 4, including negatives, are limited: for
      // example, 2 returns true and shows the message only when checkActive is true. Values of 4
      // or more return false.
      if ( PsiTherm.AllowedModulesInt == 0 )
      {
        return false;
      }
      
      if ( PsiTherm.AllowedModulesInt < 4 )
      {
        if (checkActive)
        {
          Document.ShowFunctionNotAvailable( ResourceHelper.GetString( "strUValueModulSupportNew" ) );
        }
        return true;
      }
      else
      {
        return false;
      }
    }

    private void inputFx_ValueChanged( object sender, EventArgs e )
    {
      if ( updatingDialogData )
      {
        return;
      }

      // In a limited edition the fx edit is not reported as a page change.
      if( CountOverlayChecked( true ) )
        return;

      OnDialogPageChanged( sender, e );
    }


    private void intModButton_Click( Object sender, EventArgs e )
    {
      UValueSectionProperties p = this.Data as UValueSectionProperties;

      if ( null == p )
      {
        return;
      }

      // Works on copies: the four values return to p only when the dialog closes with OK, and the
      // dialog is disposed after it closes.
      UValuePropsExDlg dlg = new UValuePropsExDlg();

      dlg.Len1 = p.Len1;
      dlg.W1 = p.W1;
      dlg.W2 = p.W2;
      dlg.Offs = p.Offs;

      if ( dlg.ShowDialog() == DialogResult.OK )
      {
        p.Len1 = dlg.Len1;
        p.W1 = dlg.W1;
        p.W2 = dlg.W2;
        p.Offs = dlg.Offs;
      }

      dlg.Dispose();
    }

    private void lengthIncludedButton_Click( Object sender, EventArgs e )
    {
      // Measuring the length is refused in a limited edition.
      if ( CountOverlayChecked( true ) )
        return;

      UValueSectionProperties p = this.Data as UValueSectionProperties;

      if ( null == p )
      {
        return;
      }

      Document doc = Application.ActiveDocument;
      IView view = Application.ActiveView;

      if ( null == doc || null == view )
      {
        return;
      }

      UValueSectionElement el = ((CyDialogData)p).Parent as UValueSectionElement;
      if ( null != el )
      {
        el.HideDialog = true;
        
        // The page tool is created once per element and kept in el.parentTool, so later clicks
        // reuse it. Its HandleParentFormHidden is attached to the element's OnParentFormHiding.
        if ( null == el.parentTool )
        {
          UValueSectionLenghtPageTool newTool = new UValueSectionLenghtPageTool( doc, view.ActiveFoil, string.Empty );
          newTool.Count = 99;
          newTool.CreateNewMode = true;
          el.OnParentFormHiding += newTool.HandleParentFormHidden;
          newTool.StartPoint = new Vector3();
          el.parentTool = newTool;

          doc.ToolStack.Push( newTool, true );
        }

        CyCore.Tools.Tool.ExclusiveMode exclusiveMode = CyCore.Tools.Tool.ExclusiveMode.IfPossible;

        // A length measuring tool owned by this page's parent form. A new tool and a new handler
        // subscription are created on each click.
        ToolUValueLength tool = new ToolUValueLength( doc, view.ActiveFoil, ResourceHelper.GetString( "toolLength" ), null, 3, MeasureType.Length, exclusiveMode, this.ParentForm );

        tool.OnToolFinished += new EventHandler<ObjectEventArgs>( ToolFinishedHandler );
        doc.ToolStack.Push( tool, true );

        // Called after both tools have been pushed.
        el.NotifyParentFormHidingRequested( new UValueSectionEventArgs( p, this.ParentForm ) );
      }
    }

    private void ToolFinishedHandler( Object sender, ObjectEventArgs e )
    {
      if ( null == sender )
        return;

      if ( null == e )
        return;

      // An ignored event leaves el.HideDialog set.
      if ( null == e.Arguments )
        return;

      try
      {
        // Arguments that cannot be converted to double throw, and the catch only logs them.
        double d = Convert.ToDouble( e.Arguments );

        UValueSectionProperties p = this.Data as UValueSectionProperties;

        if ( null == p )
        {
          return;
        }
  
      	p.UValueLenght = d;

        // Reloading the controls also clears the yellow highlight once the length reaches 0.00001.
        UpdateDialogDataResult resul = UpdateDialogData( false );

        UValueSectionElement el = ((CyDialogData)p).Parent as UValueSectionElement;
        if (null != el)
          el.HideDialog = false;

        ToolUValueLength tool = sender as ToolUValueLength;
        if ( null != tool )
        {
          // The handler detaches itself; delegates for the same method on the same instance
          // compare equal, so the subscription made on the click is removed.
          tool.OnToolFinished -= new EventHandler<ObjectEventArgs>( ToolFinishedHandler );
        }

        Application.StatusbarText = ResourceHelper.GetString( "statusPointLengthFinished" );
      }
      catch ( Exception ex )
      {
        Logging.Log( this, ex.StackTrace, LoggingType.Error );
        return;
      }
    }

    /// <summary>
    /// Releases all resources used by this control.
    /// </summary>
    /// <param name="disposing">True if disposing and should release managed code</param>
    protected override void Dispose( bool disposing )
    {
      // Clean up any resources being used.
      if ( disposing )
      {
        // Only components is released here; base.Dispose handles the child controls.
        if ( components != null )
        {
          components.Dispose();
        }
      }

      base.Dispose( disposing );
    }

    #region Windows Forms Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( UValueSectionPage ) );
      Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
      this.txtLettering = new System.Windows.Forms.TextBox();
      this.modulUButton = new Infragistics.Win.Misc.UltraButton();
      this.glaserControl1 = new Glaserdiagramm.GlaserControl();
      this.glaserDiagramGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
      this.lblEditable = new Infragistics.Win.Misc.UltraLabel();
      this.lengthControlGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
      this.lengthIncludedButton = new Infragistics.Win.Misc.UltraButton();
      this.checkEditFxU = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.editUValue = new Brivelin.CyGUI.Controls.NumericEditor();
      this.lengthEdit = new Brivelin.CyGUI.Controls.NumericEditor();
      this.lblLenght = new Infragistics.Win.Misc.UltraLabel();
      this.intModButton = new Infragistics.Win.Misc.UltraButton();
      this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
      this.fxValueEdit = new Brivelin.CyGUI.Controls.NumericEditor();
      this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
      this.fxFactorGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
      this.fxOptionControl = new System.Windows.Forms.ComboBox();
      ((System.ComponentModel.ISupportInitialize)(this.glaserDiagramGroupBox)).BeginInit();
      this.glaserDiagramGroupBox.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.lengthControlGroupBox)).BeginInit();
      this.lengthControlGroupBox.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.checkEditFxU)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.editUValue)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.lengthEdit)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.fxValueEdit)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.fxFactorGroupBox)).BeginInit();
      this.fxFactorGroupBox.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
      this.SuspendLayout();
      // 
      // txtLettering
      // 
      resources.ApplyResources( this.txtLettering, "txtLettering" );
      this.txtLettering.Name = "txtLettering";
      // 
      // modulUButton
      // 
      resources.ApplyResources( this.modulUButton, "modulUButton" );
      this.modulUButton.Name = "modulUButton";
      this.modulUButton.Click += new System.EventHandler( BtnCalculate_Clicked );
      // 
      // glaserControl1
      // 
      this.glaserControl1.BackColor = System.Drawing.Color.Transparent;
      this.glaserControl1.Bauvorhaben = Brivelin.PlugIns.PsiTherm.Resources.Strings.strMultiTempCalcStep2Note3;
      this.glaserControl1.Beschriftung = 1F;
      this.glaserControl1.Beschriftung_Werte = 1F;
      this.glaserControl1.Buerozeile = Brivelin.PlugIns.PsiTherm.Resources.Strings.strMultiTempCalcStep2Note3;
      this.glaserControl1.DatenPfad = "Data";
      this.glaserControl1.Dunst_Dauer = 0F;
      this.glaserControl1.Dunst_Feucht_Aussen = 0F;
      this.glaserControl1.Dunst_Feucht_Innen = 0F;
      this.glaserControl1.Dunst_Temp_Aussen = 0F;
      this.glaserControl1.Dunst_Temp_Dach = 0F;
      this.glaserControl1.Dunst_Temp_Dach_Ja = 0F;
      this.glaserControl1.Dunst_Temp_Innen = 0F;
      this.glaserControl1.Grafik_Qualitaet = 1F;
      this.glaserControl1.Legende = 1F;
      resources.ApplyResources( this.glaserControl1, "glaserControl1" );
      this.glaserControl1.Name = "glaserControl1";
      this.glaserControl1.Prozent = 0F;
      this.glaserControl1.RSE = 0F;
      this.glaserControl1.RSI = 0F;
      this.glaserControl1.Schichtbereich = null;
      this.glaserControl1.Skalentyp = 1F;
      this.glaserControl1.Sprache = 1F;
      this.glaserControl1.Tau_Dauer = 0F;
      this.glaserControl1.Tau_Feucht_Aussen = 0F;
      this.glaserControl1.Tau_Feucht_Innen = 0F;
      this.glaserControl1.Tau_Temp_Aussen = 0F;
      this.glaserControl1.Tau_Temp_Innen = 0F;
      this.glaserControl1.Typ = null;
      // 
      // glaserDiagramGroupBox
      // 
      this.glaserDiagramGroupBox.Controls.Add( this.glaserControl1 );
      resources.ApplyResources( this.glaserDiagramGroupBox, "glaserDiagramGroupBox" );
      this.glaserDiagramGroupBox.Name = "glaserDiagramGroupBox";
      // 
      // lblEditable
      // 
      resources.ApplyResources( appearance1, "appearance1" );
      resources.ApplyResources( appearance1.FontData, "appearance1.FontData" );
      appearance1.ForceApplyResources = "FontData|";
      this.lblEditable.Appearance = appearance1;
      resources.ApplyResources( this.lblEditable, "lblEditable" );
      this.lblEditable.Name = "lblEditable";
      // 
      // lengthControlGroupBox
      // 
      this.lengthControlGroupBox.Controls.Add( this.lengthIncludedButton );
      this.lengthControlGroupBox.Controls.Add( this.checkEditFxU );
      this.lengthControlGroupBox.Controls.Add( this.editUValue );
      this.lengthControlGroupBox.Controls.Add( this.lengthEdit );
      this.lengthControlGroupBox.Controls.Add( this.lblLenght );
      this.lengthControlGroupBox.Controls.Add( this.intModButton );
      this.lengthControlGroupBox.Controls.Add( this.modulUButton );
      this.lengthControlGroupBox.Controls.Add( this.txtLettering );
      this.lengthControlGroupBox.Controls.Add( this.ultraLabel2 );
      this.lengthControlGroupBox.Controls.Add( this.lblEditable );
      resources.ApplyResources( this.lengthControlGroupBox, "lengthControlGroupBox" );
      this.lengthControlGroupBox.Name = "lengthControlGroupBox";
      // 
      // lengthIncludedButton
      // 
      resources.ApplyResources( this.lengthIncludedButton, "lengthIncludedButton" );
      this.lengthIncludedButton.Name = "lengthIncludedButton";
      this.lengthIncludedButton.Click += new System.EventHandler( lengthIncludedButton_Click );
      // 
      // checkEditFxU
      // 
      resources.ApplyResources( this.checkEditFxU, "checkEditFxU" );
      this.checkEditFxU.Name = "checkEditFxU";
      // 
      // editUValue
      // 
      this.editUValue.BackColor = System.Drawing.Color.Transparent;
      this.editUValue.LabelWidth = 55;
      resources.ApplyResources( this.editUValue, "editUValue" );
      this.editUValue.MaxValue = 10000D;
      this.editUValue.Name = "editUValue";
      this.editUValue.Value = 1D;
      this.editUValue.ValueType = Brivelin.CyGUI.Controls.NumericValueType.HeatTransmittanceCoefficient;
      // 
      // lengthEdit
      // 
      this.lengthEdit.BackColor = System.Drawing.Color.Transparent;
      this.lengthEdit.LabelWidth = 40;
      resources.ApplyResources( this.lengthEdit, "lengthEdit" );
      this.lengthEdit.MaxValue = 10000000D;
      this.lengthEdit.Name = "lengthEdit";
      this.lengthEdit.Value = 1D;
      this.lengthEdit.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Lenght;
      // 
      // lblLenght
      // 
      resources.ApplyResources( appearance2, "appearance2" );
      resources.ApplyResources( appearance2.FontData, "appearance2.FontData" );
      appearance2.ForceApplyResources = "FontData|";
      this.lblLenght.Appearance = appearance2;
      resources.ApplyResources( this.lblLenght, "lblLenght" );
      this.lblLenght.Name = "lblLenght";
      // 
      // intModButton
      // 
      resources.ApplyResources( this.intModButton, "intModButton" );
      this.intModButton.Name = "intModButton";
      this.intModButton.Click += new System.EventHandler( intModButton_Click );
      // 
      // ultraLabel2
      // 
      resources.ApplyResources( appearance3, "appearance3" );
      resources.ApplyResources( appearance3.FontData, "appearance3.FontData" );
      appearance3.ForceApplyResources = "FontData|";
      this.ultraLabel2.Appearance = appearance3;
      resources.ApplyResources( this.ultraLabel2, "ultraLabel2" );
      this.ultraLabel2.Name = "ultraLabel2";
      // 
      // fxValueEdit
      // 
      this.fxValueEdit.BackColor = System.Drawing.Color.Transparent;
      this.fxValueEdit.DecimalPlaces = 3;
      this.fxValueEdit.LabelWidth = 40;
      resources.ApplyResources( this.fxValueEdit, "fxValueEdit" );
      this.fxValueEdit.MaxValue = 2D;
      this.fxValueEdit.Name = "fxValueEdit";
      this.fxValueEdit.Value = 1D;
      // 
      // ultraLabel3
      //
      resources.ApplyResources( appearance4, "appearance4" );
      resources.ApplyResources( appearance4.FontData, "appearance4.FontData" );
      appearance4.ForceApplyResources = "FontData|";
      this.ultraLabel3.Appearance = appearance4;
      resources.ApplyResources( this.ultraLabel3, "ultraLabel3" );
      this.ultraLabel3.Name = "ultraLabel3";
      // 
      // fxFactorGroupBox
      // 
      this.fxFactorGroupBox.Controls.Add( this.fxOptionControl );
      this.fxFactorGroupBox.Controls.Add( this.fxValueEdit );
      this.fxFactorGroupBox.Controls.Add( this.ultraLabel3 );
      resources.ApplyResources( this.fxFactorGroupBox, "fxFactorGroupBox" );
      this.fxFactorGroupBox.Name = "fxFactorGroupBox";
      // 
      // fxOptionControl
      // 
      this.fxOptionControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.fxOptionControl.FormattingEnabled = true;
      this.fxOptionControl.Items.AddRange( new object[] {
            resources.GetString("fxOptionControl.Items"),
            resources.GetString("fxOptionControl.Items1"),
            resources.GetString("fxOptionControl.Items2"),
            resources.GetString("fxOptionControl.Items3"),
            resources.GetString("fxOptionControl.Items4"),
            resources.GetString("fxOptionControl.Items5"),
            resources.GetString("fxOptionControl.Items6"),
            resources.GetString("fxOptionControl.Items7")} );
      resources.ApplyResources( this.fxOptionControl, "fxOptionControl" );
      this.fxOptionControl.Name = "fxOptionControl";
      // 
      // UValueSectionPage
      // 
      resources.ApplyResources( this, "$this" );
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add( this.fxFactorGroupBox );
      this.Controls.Add( this.lengthControlGroupBox );
      this.Controls.Add( this.glaserDiagramGroupBox );
      this.Name = "UValueSectionPage";
      this.FinishingDialogPage += new CyGUI.Base.CyFinishDialogEventHandler( ThangleUI_FinishedDialogPage );
      this.InitDialogPage += new CyGUI.Base.CyInitDialogEventHandler( ThangleUI_InitDialogPage );
      ((System.ComponentModel.ISupportInitialize)(this.glaserDiagramGroupBox)).EndInit();
      this.glaserDiagramGroupBox.ResumeLayout( false );
      ((System.ComponentModel.ISupportInitialize)(this.lengthControlGroupBox)).EndInit();
      this.lengthControlGroupBox.ResumeLayout( false );
      this.lengthControlGroupBox.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.checkEditFxU)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.editUValue)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.lengthEdit)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.fxValueEdit)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.fxFactorGroupBox)).EndInit();
      this.fxFactorGroupBox.ResumeLayout( false );
      ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
      this.ResumeLayout( false );

    }

    #endregion
  }
}
