/*
 * Edits 2D view properties on one dialog page: object name, display scale (a preset or a free
 * value), exact 3D depiction as contour or axis, and section-line settings. UpdateDialogData
 * copies values in either direction between the page controls and the View2DProperties held as
 * base.Data, and the updatingDialogData flag guards it. OnInitDialogPage shows the section
 * controls only for section views. Extern_Init and Extern_Refresh let callers bind a properties
 * object and reload the page. Every control change handler reports to OnDialogPageChanged.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;
using Brivelin.CySolid;

using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

#nullable enable

/* Provide the page for a views properties dialog. */

namespace Brivelin.CyCore.Views;

public class View2DPropertiesPage :
        CyUserDialogPage
{
  /// <summary>
  /// Preset scales matched to the frame-size combo items by position. The combo's SelectedIndex is
  /// used directly as an index here, and FindCorrFormatSize maps a scale back to that index.
  /// </summary>
  private double[]  _asScaleVals;

  private Label           _GeneralLabel;
  private UltraTextEditor _ObjectName;
  private UltraGroupBox   _DisplayScale;
  private UltraCheckEditor _ScaleFree;
  private ComboBox        _ScaleFrameSize;
  private Label           _PaperLabel;
  private NumericEditor   _ScaleFreeVal;
  private UltraGroupBox   _3DDepiction;
  private UltraCheckEditor _Exact3DObjects;
  private RadioButton     _3DContour;
  private RadioButton     _3DAxis;
  private UltraGroupBox   _SectionHiddenLine;
  private UltraCheckEditor _lineHidden;
  private UltraGroupBox   _SectionLine;
  private Label           _SectionlineLabel;
  private FillPropertiesPreview _filPropPrev;
  private Label           _SectionlineLabel1;
  private LinePropertiesPreview _linePropPrev;
  private UltraCheckEditor _SameAdjustments;

  private System.ComponentModel.IContainer
                  components;
  /// <summary>
  /// Clean up any resources being used.
  /// </summary>

  public View2DPropertiesPage()
  {
    InitializeComponent();
  }

  /// <summary>
  /// Disposes the components container only on an explicit dispose, then lets the base release the
  /// rest.
  /// </summary>
  protected override void Dispose(bool disposing)
  {
    if (disposing)
    {
      if (components != null)
      {
        components.Dispose();
      }
    }
    base.Dispose (disposing);
  }

  /// <summary>
  /// The dialog was initialized. Handle hiding/showing some controls.
  /// </summary>

  protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
  {
    // Data that is not a View2DProperties leaves the page as laid out. The section controls become
    // visible only when the bound properties describe a section view.
    View2DProperties props = base.Data as View2DProperties;
    if (props != null)
    {
      if (props.SectionView)
      {
        // Show section properties.

        _SectionHiddenLine.Visible = true;
        _lineHidden.Visible = true;

        _SectionLine.Visible = true;
        _SectionlineLabel1.Visible = true;
        _linePropPrev.Visible = true;

        _SectionlineLabel.Visible = true;
        _filPropPrev.Visible = true;

        // Loading the clip line and fill here means the previews show the current section styles
        // as soon as the page appears.
        _linePropPrev.LineProperties = props.ClipLineProps;
        _filPropPrev.FillProperties = props.ClipFillProps;
        _SameAdjustments.Visible = true;
      }
    }
    base.OnInitDialogPage (sender, e);
  }
  protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
  {
    // A call made while values are already being copied returns NoOperation, so writing controls
    // inside this method cannot start a second transfer.
    if (updatingDialogData)
    {
      return UpdateDialogDataResult.NoOperation;
    }
    View2DProperties      props = base.Data as View2DProperties;
    if (props == null)
    {
      return UpdateDialogDataResult.DataInvalid;
    }

    // The flag is cleared again only just before the single return at the end, and both branches
    // reach that return.
    updatingDialogData  = true;
    UpdateDialogDataResult  retVal;
    if (updateDialogData)
    {
      // Update the view-Properties from the dialog.

      props.ObjectName  = _ObjectName.Text;

      // An empty combo selection gives -1. It is clamped to 0, so the preset lookup uses the first
      // preset instead of indexing out of range.
      int   iScale  = _ScaleFrameSize.SelectedIndex;
      if (iScale < 0)
      {
        iScale  = 0;
      }

      // The free value comes from the numeric editor, which InitializeComponent limits to 1 to
      // 10000.
      if (_ScaleFree.Checked)
      {
        props.Scale = _ScaleFreeVal.Value;
      }
      else
      {
        props.Scale = _asScaleVals[iScale];
      }

      props.Exact3DObjects  = _Exact3DObjects.Checked;
      props.Contour3DObjects
                            = _3DContour.Checked;


      // Section settings are written only for section views, the same case in which
      // OnInitDialogPage shows their controls.
      if (props.SectionView)
      {
        props.SectionHiddenLine
                                    = _lineHidden.Checked;
        props.ClipLineProps         = _linePropPrev.LineProperties;
        props.ClipFillProps         = _filPropPrev.FillProperties;
        props.ApplyClipFillPropsGenerally
                                    = _SameAdjustments.Checked;
      }
      retVal  = UpdateDialogDataResult.DataValidated;
    }
    else
    {
      // Update the dialog from the view-Properties.

      _ObjectName.Text              = props.ObjectName;
      // FindCorrFormatSize returns -1 when no preset matches, which clears the combo selection.
      // The check below turns that into free mode.
      _ScaleFrameSize.SelectedIndex = FindCorrFormatSize (props.Scale);
      _ScaleFreeVal.Value           = props.Scale;
      // A scale that matches no preset leaves SelectedIndex at -1. The free value was already
      // copied above, so only the check box has to be switched. A matching scale unchecks the
      // box so the preset is used.
      if (_ScaleFrameSize.SelectedIndex < 0)
      {
        /* If the scale of the *props does not equal any of the predefined
         *  frame sizes let us assume "freely defined".
         */
        _ScaleFree.Checked          = true;
      }
      else
      {
        _ScaleFree.Checked          = false;
      }

      _Exact3DObjects.Checked       = props.Exact3DObjects;
      // The radios are editable only while exact depiction is on. Here they are disabled for a
      // false value, and _OnExactChanged sets both from the check box afterwards.
      if (!props.Exact3DObjects)
      {
        _3DContour.Enabled  = false;
        _3DAxis.Enabled     = false;
      }
      // One flag drives both radios, so exactly one of contour and axis ends up checked.
      _3DContour.Checked            = props.Contour3DObjects;
      _3DAxis.Checked               = !props.Contour3DObjects;

      if (props.SectionView)
      {
        _lineHidden.Checked         = props.SectionHiddenLine;
        _linePropPrev.LineProperties= props.ClipLineProps;
        _filPropPrev.FillProperties = props.ClipFillProps;
        _SameAdjustments.Checked    = props.ApplyClipFillPropsGenerally;
      }
      retVal  = UpdateDialogDataResult.DialogUpdated;
    }

    // After either direction exactly one scale input stays editable: the preset combo when free
    // scaling is off, the numeric editor when it is on.
    _ScaleFrameSize.Enabled = !_ScaleFree.Checked;
    _ScaleFreeVal.Enabled   =  _ScaleFree.Checked;

    updatingDialogData  = false;
    return retVal;
  }
  /// <summary>
  /// Tries to figure out the frame size index from the given scale.
  /// </summary>
  /// <returns>
  /// (int) -1 if it can't find a matching frame index.
  ///        otherwise the index of the matching predefined scale.
  /// </returns>

  private int FindCorrFormatSize (double fScale)
  {
    /* We use an error tolerant match.
     */
    for (int i = 0; i < _asScaleVals.Length; ++i)
    {
      // Util.NearEqual gives a tolerant comparison, so a scale that differs from a preset only by
      // rounding still selects it. The first matching preset wins; if none matches, the loop ends
      // and -1 is returned.
      if (Util.NearEqual (_asScaleVals[i], fScale))
      {
        return i;
      }
    }
    return  -1;
  }
  /// <summary>
  /// Ugly but generated automatically.
  /// </summary>

  private void InitializeComponent()
  {
    var resources = new System.ComponentModel.ComponentResourceManager(typeof(View2DPropertiesPage));
    _GeneralLabel = new Label();
    _ObjectName = new UltraTextEditor();
    _DisplayScale = new UltraGroupBox();
    _ScaleFree = new UltraCheckEditor();
    _ScaleFrameSize = new ComboBox();
    _PaperLabel = new Label();
    _ScaleFreeVal = new NumericEditor();
    _3DDepiction = new UltraGroupBox();
    _Exact3DObjects = new UltraCheckEditor();
    _3DContour = new RadioButton();
    _3DAxis = new RadioButton();
    _SectionHiddenLine = new UltraGroupBox();
    _SectionLine = new UltraGroupBox();
    _SameAdjustments = new UltraCheckEditor();
    _SectionlineLabel1 = new Label();
    _filPropPrev = new FillPropertiesPreview();
    _SectionlineLabel = new Label();
    _linePropPrev = new LinePropertiesPreview();
    _lineHidden = new UltraCheckEditor();
    ((ISupportInitialize) (_ObjectName)).BeginInit();
    ((ISupportInitialize) (_DisplayScale)).BeginInit();
    ((System.Windows.Forms.Control) (_DisplayScale)).SuspendLayout();
    ((ISupportInitialize) (_ScaleFreeVal)).BeginInit();
    ((ISupportInitialize) (_3DDepiction)).BeginInit();
    ((System.Windows.Forms.Control) (_3DDepiction)).SuspendLayout();
    ((ISupportInitialize) (_SectionHiddenLine)).BeginInit();
    ((System.Windows.Forms.Control) (_SectionHiddenLine)).SuspendLayout();
    ((ISupportInitialize) (_SectionLine)).BeginInit();
    ((System.Windows.Forms.Control) (_SectionLine)).SuspendLayout();
    ((ISupportInitialize) (this)).BeginInit();
    ((System.Windows.Forms.Control) (this)).SuspendLayout();
    resources.ApplyResources(_GeneralLabel, "_GeneralLabel");
    _GeneralLabel.Name = "_GeneralLabel";
    resources.ApplyResources(_ObjectName, "_ObjectName");
    ((System.Windows.Forms.Control) (_ObjectName)).Name = "_ObjectName";
    _ObjectName.ValueChanged += new System.EventHandler(_OnSomethingChanged);
    ((System.Windows.Forms.Control) (_DisplayScale)).Controls.Add(_ScaleFree);
    ((System.Windows.Forms.Control) (_DisplayScale)).Controls.Add(_ScaleFrameSize);
    ((System.Windows.Forms.Control) (_DisplayScale)).Controls.Add(_PaperLabel);
    ((System.Windows.Forms.Control) (_DisplayScale)).Controls.Add(_ScaleFreeVal);
    resources.ApplyResources(_DisplayScale, "_DisplayScale");
    ((System.Windows.Forms.Control) (_DisplayScale)).Name = "_DisplayScale";
    resources.ApplyResources(_ScaleFree, "_ScaleFree");
    ((System.Windows.Forms.Control) (_ScaleFree)).Name = "_ScaleFree";
    _ScaleFrameSize.DropDownStyle = ComboBoxStyle.DropDownList;
    resources.ApplyResources(_ScaleFrameSize, "_ScaleFrameSize");
    _ScaleFrameSize.Items.AddRange(new object[] {resources.GetString("_ScaleFrameSize.Items"), resources.GetString("_ScaleFrameSize.Items1"), resources.GetString("_ScaleFrameSize.Items2"), resources.GetString("_ScaleFrameSize.Items3"), resources.GetString("_ScaleFrameSize.Items4"), resources.GetString("_ScaleFrameSize.Items5")});
    _ScaleFrameSize.Name = "_ScaleFrameSize";
    resources.ApplyResources(_PaperLabel, "_PaperLabel");
    _PaperLabel.Name = "_PaperLabel";
    ((System.Windows.Forms.Control) (_ScaleFreeVal)).BackColor = System.Drawing.Color.Transparent;
    resources.ApplyResources(_ScaleFreeVal, "_ScaleFreeVal");
    _ScaleFreeVal.MaxValue = 10000.0;
    _ScaleFreeVal.MinValue = 1.0;
    ((System.Windows.Forms.Control) (_ScaleFreeVal)).Name = "_ScaleFreeVal";
    _ScaleFreeVal.Value = 1.0;
    ((System.Windows.Forms.Control) (_3DDepiction)).Controls.Add(_Exact3DObjects);
    ((System.Windows.Forms.Control) (_3DDepiction)).Controls.Add(_3DContour);
    ((System.Windows.Forms.Control) (_3DDepiction)).Controls.Add(_3DAxis);
    resources.ApplyResources(_3DDepiction, "_3DDepiction");
    ((System.Windows.Forms.Control) (_3DDepiction)).Name = "_3DDepiction";
    resources.ApplyResources(_Exact3DObjects, "_Exact3DObjects");
    ((System.Windows.Forms.Control) (_Exact3DObjects)).Name = "_Exact3DObjects";
    _Exact3DObjects.CheckedChanged += new System.EventHandler(_OnExactChanged);
    resources.ApplyResources(_3DContour, "_3DContour");
    _3DContour.Name = "_3DContour";
    resources.ApplyResources(_3DAxis, "_3DAxis");
    _3DAxis.Name = "_3DAxis";
    _3DAxis.TabStop = true;
    ((System.Windows.Forms.Control) (_SectionHiddenLine)).Controls.Add(_SectionLine);
    ((System.Windows.Forms.Control) (_SectionHiddenLine)).Controls.Add(_lineHidden);
    resources.ApplyResources(_SectionHiddenLine, "_SectionHiddenLine");
    ((System.Windows.Forms.Control) (_SectionHiddenLine)).Name = "_SectionHiddenLine";
    ((System.Windows.Forms.Control) (_SectionLine)).Controls.Add(_SameAdjustments);
    ((System.Windows.Forms.Control) (_SectionLine)).Controls.Add(_SectionlineLabel1);
    ((System.Windows.Forms.Control) (_SectionLine)).Controls.Add(_filPropPrev);
    ((System.Windows.Forms.Control) (_SectionLine)).Controls.Add(_SectionlineLabel);
    ((System.Windows.Forms.Control) (_SectionLine)).Controls.Add(_linePropPrev);
    resources.ApplyResources(_SectionLine, "_SectionLine");
    ((System.Windows.Forms.Control) (_SectionLine)).Name = "_SectionLine";
    resources.ApplyResources(_SameAdjustments, "_SameAdjustments");
    ((System.Windows.Forms.Control) (_SameAdjustments)).Name = "_SameAdjustments";
    _SameAdjustments.CheckedChanged += new System.EventHandler(_OnClipFillPropsApplyGenerally);
    resources.ApplyResources(_SectionlineLabel1, "_SectionlineLabel1");
    _SectionlineLabel1.Name = "_SectionlineLabel1";
    ((System.Windows.Forms.Control) (_filPropPrev)).Cursor = System.Windows.Forms.Cursors.Hand;
    _filPropPrev.FillProperties = null;
    resources.ApplyResources(_filPropPrev, "_filPropPrev");
    ((System.Windows.Forms.Control) (_filPropPrev)).Name = "_filPropPrev";
    _filPropPrev.PropertiesChanged += new PropertiesChangedEventHandler(_OnFillChanged);
    resources.ApplyResources(_SectionlineLabel, "_SectionlineLabel");
    _SectionlineLabel.Name = "_SectionlineLabel";
    ((System.Windows.Forms.Control) (_linePropPrev)).Cursor = System.Windows.Forms.Cursors.Hand;
    resources.ApplyResources(_linePropPrev, "_linePropPrev");
    ((System.Windows.Forms.Control) (_linePropPrev)).Name = "_linePropPrev";
    _linePropPrev.PropertiesChanged += new PropertiesChangedEventHandler(_OnLineChanged);
    resources.ApplyResources(_lineHidden, "_lineHidden");
    ((System.Windows.Forms.Control) (_lineHidden)).Name = "_lineHidden";
    _lineHidden.CheckedChanged += new System.EventHandler(_OnSectionLineHiddenChanged);
    ((System.Windows.Forms.Control) (this)).Controls.Add(_SectionHiddenLine);
    ((System.Windows.Forms.Control) (this)).Controls.Add(_3DDepiction);
    ((System.Windows.Forms.Control) (this)).Controls.Add(_DisplayScale);
    ((System.Windows.Forms.Control) (this)).Controls.Add(_ObjectName);
    ((System.Windows.Forms.Control) (this)).Controls.Add(_GeneralLabel);
    ((System.Windows.Forms.Control) (this)).Name = "View2DPropertiesPage";
    resources.ApplyResources(this, "$this");
    ((ISupportInitialize) (_ObjectName)).EndInit();
    ((ISupportInitialize) (_DisplayScale)).EndInit();
    ((System.Windows.Forms.Control) (_DisplayScale)).ResumeLayout(false);
    ((System.Windows.Forms.Control) (_DisplayScale)).PerformLayout();
    ((ISupportInitialize) (_ScaleFreeVal)).EndInit();
    ((ISupportInitialize) (_3DDepiction)).EndInit();
    ((System.Windows.Forms.Control) (_3DDepiction)).ResumeLayout(false);
    ((ISupportInitialize) (_SectionHiddenLine)).EndInit();
    ((System.Windows.Forms.Control) (_SectionHiddenLine)).ResumeLayout(false);
    ((ISupportInitialize) (_SectionLine)).EndInit();
    ((System.Windows.Forms.Control) (_SectionLine)).ResumeLayout(false);
    ((ISupportInitialize) (this)).EndInit();
    ((System.Windows.Forms.Control) (this)).ResumeLayout(false);
    ((System.Windows.Forms.Control) (this)).PerformLayout();
  }

  #region Event handlers

  /// <summary>
  /// Control changes are only forwarded to OnDialogPageChanged without touching the data. Values
  /// reach the properties only through UpdateDialogData(true).
  /// </summary>
  private void _OnSomethingChanged(object sender, System.EventArgs e)
  {
    this.OnDialogPageChanged (sender, e);
  }
  /// <summary>
  /// Keeps the contour and axis radios enabled exactly while exact depiction is checked, then
  /// reports the change.
  /// </summary>
  private void _OnExactChanged(object sender, EventArgs e)
  {
    _3DContour.Enabled              = _Exact3DObjects.Checked;
    _3DAxis.Enabled                 = _Exact3DObjects.Checked;

    this.OnDialogPageChanged (sender, e);
  }
  private void _OnSectionLineHiddenChanged(object sender, EventArgs e)
  {
    this.OnDialogPageChanged (sender, e);
  }
  private void _OnFillChanged(object sender, PropertiesPreviewEventArgs e)
  {
    this.OnDialogPageChanged (sender, e);
  }
  private void _OnLineChanged(object sender, PropertiesPreviewEventArgs e)
  {
    this.OnDialogPageChanged (sender, e);
  }
  private void _OnClipFillPropsApplyGenerally(object sender, EventArgs e)
  {
    this.OnDialogPageChanged (sender, e);
  }

  #endregion
  #region External programming interface

  /// <summary>
  /// Initializes the dialog with the props.
  /// </summary>
  /// <param name="props"></param>

  public void Extern_Init (View2DProperties props)
  {
    // Binds the properties first and then fills the controls from them. Any exception is logged
    // with its stack trace and not rethrown, so the caller is not told of a failure.
    try
    {
      this.SetDataReference (props);
      this.Extern_Refresh  ();
    }
    catch (Exception exc)
    {
      Logging.Log (this, exc.StackTrace, LoggingType.Error);
    }
  }
  /// <summary>
  /// Refreshes the dialog with the (maybe changed) props.
  /// </summary>

  public void Extern_Refresh ()
  {
    try
    {
      UpdateDialogDataResult  eRslt;
      // Passing false copies the properties into the controls. The returned result is not used.
      eRslt = this.UpdateDialogData (false);
    }
    catch (Exception exc)
    {
      Logging.Log (this, exc.StackTrace, LoggingType.Error);
    }
  }
  #endregion
}
