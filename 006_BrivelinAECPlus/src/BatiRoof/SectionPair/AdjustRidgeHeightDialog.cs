// Brivelin.AECPlus.BatiRoof.SectionPair.AdjustRidgeHeightDialog

#region Using directives

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.AECPlus.Tools;
using Brivelin.CyGUI.Controls;
using Brivelin.CyMath;
using Infragistics.Win;
using Infragistics.Win.Misc;

#endregion

namespace Brivelin.AECPlus.BatiRoof.SectionPair
{
  /// <summary>
  /// Lets the user change the ridge height of the current section, either through its last crease
  /// or by shifting every support height. There is no checkbox, so the opposite section is always
  /// included when it exists and meets the conditions in ComputeData. adjustDrawMode_, set by the
  /// radio buttons, selects the method and the marked reference point.
  /// </summary>
  public class AdjustRidgeHeightDialog : BaseAdjustHeightDialog
  {
    #region Constructor

    /// <summary>
    /// Used for editing. The Load handler refreshes after ShowControls.
    /// </summary>
    public AdjustRidgeHeightDialog(SectionPairCalculator pairCalc, eSectionType secType)
      : base(pairCalc, secType)
    {
      InitializeComponent();
      setControls_ = true;
    }

    /// <summary>
    /// Used with a requested height. It refreshes here with that height, and the Load handler does
    /// not refresh again.
    /// </summary>
    public AdjustRidgeHeightDialog(SectionPairCalculator pairCalc, double targetHeight)
      : base(pairCalc)
    {
      InitializeComponent();
      setControls_ = false;
      ridgeHeight_.Value = targetHeight;
      UpdateAdjustDialog();
    }

    #endregion


    #region Protected methods

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (components != null)
          components.Dispose();
      }
      base.Dispose(disposing);
    }


    protected void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AdjustRidgeHeightDialog));
      this.heightGroupBox_ = new Infragistics.Win.Misc.UltraGroupBox();
      this.chSuppHeightRadioB_ = new System.Windows.Forms.RadioButton();
      this.chMeasAboutWallRadioB_ = new System.Windows.Forms.RadioButton();
      this.chBeInfPurlinRadioB_ = new System.Windows.Forms.RadioButton();
      this.chMeasAtEaveRadioB_ = new System.Windows.Forms.RadioButton();
      this.heightGroupTxtBox_ = new Infragistics.Win.Misc.UltraGroupBox();
      this.ridgeHeight_ = new Brivelin.AECPlus.Tools.BatiNumericBox();
      this.eavesHeightLabel_ = new Infragistics.Win.Misc.UltraLabel();
      ((System.ComponentModel.ISupportInitialize)(this.heightGroupBox_)).BeginInit();
      this.heightGroupBox_.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.heightGroupTxtBox_)).BeginInit();
      this.heightGroupTxtBox_.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ridgeHeight_)).BeginInit();
      this.SuspendLayout();
      this.heightGroupBox_.Controls.Add(this.chSuppHeightRadioB_);
      this.heightGroupBox_.Controls.Add(this.chMeasAboutWallRadioB_);
      this.heightGroupBox_.Controls.Add(this.chBeInfPurlinRadioB_);
      this.heightGroupBox_.Controls.Add(this.chMeasAtEaveRadioB_);
      resources.ApplyResources(this.heightGroupBox_, "heightGroupBox_");
      this.heightGroupBox_.Name = "heightGroupBox_";
      resources.ApplyResources(this.chSuppHeightRadioB_, "chSuppHeightRadioB_");
      this.chSuppHeightRadioB_.Name = "chSuppHeightRadioB_";
      this.chSuppHeightRadioB_.TabStop = true;
      this.chSuppHeightRadioB_.UseVisualStyleBackColor = true;
      this.chSuppHeightRadioB_.CheckedChanged += new System.EventHandler(this.chSuppHeightRadioB__CheckedChanged);
      resources.ApplyResources(this.chMeasAboutWallRadioB_, "chMeasAboutWallRadioB_");
      this.chMeasAboutWallRadioB_.Name = "chMeasAboutWallRadioB_";
      this.chMeasAboutWallRadioB_.TabStop = true;
      this.chMeasAboutWallRadioB_.UseVisualStyleBackColor = true;
      this.chMeasAboutWallRadioB_.CheckedChanged += new System.EventHandler(this.chMeasAboutWallRadioB__CheckedChanged);
      resources.ApplyResources(this.chBeInfPurlinRadioB_, "chBeInfPurlinRadioB_");
      this.chBeInfPurlinRadioB_.Name = "chBeInfPurlinRadioB_";
      this.chBeInfPurlinRadioB_.TabStop = true;
      this.chBeInfPurlinRadioB_.UseVisualStyleBackColor = true;
      this.chBeInfPurlinRadioB_.CheckedChanged += new System.EventHandler(this.infPurlinRadioB_Click);
      resources.ApplyResources(this.chMeasAtEaveRadioB_, "chMeasAtEaveRadioB_");
      this.chMeasAtEaveRadioB_.Name = "chMeasAtEaveRadioB_";
      this.chMeasAtEaveRadioB_.TabStop = true;
      this.chMeasAtEaveRadioB_.UseVisualStyleBackColor = true;
      this.chMeasAtEaveRadioB_.CheckedChanged += new System.EventHandler(this.chMeasAtEaveRadioB__CheckedChanged);
      this.heightGroupTxtBox_.Controls.Add(this.ridgeHeight_);
      this.heightGroupTxtBox_.Controls.Add(this.eavesHeightLabel_);
      resources.ApplyResources(this.heightGroupTxtBox_, "heightGroupTxtBox_");
      this.heightGroupTxtBox_.Name = "heightGroupTxtBox_";
      this.ridgeHeight_.BackColor = Color.Transparent;
      this.ridgeHeight_.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Length;
      resources.ApplyResources(this.ridgeHeight_, "ridgeHeight_");
      this.ridgeHeight_.MaxValue = 9999.0;
      this.ridgeHeight_.Name = "ridgeHeight_";
      this.ridgeHeight_.Value = 1.0;
      this.ridgeHeight_.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
      this.ridgeHeight_.Leave += new System.EventHandler(this.ridgeHeight__Leave);
      resources.ApplyResources(this.eavesHeightLabel_, "eavesHeightLabel_");
      this.eavesHeightLabel_.Name = "eavesHeightLabel_";
      resources.ApplyResources(this, "$this");
      this.Controls.Add(this.heightGroupTxtBox_);
      this.Controls.Add(this.heightGroupBox_);
      this.Name = "AdjustRidgeHeightDialog";
      this.Load += new System.EventHandler(this.AdjustRidgeHeightDialog_Load);
      ((System.ComponentModel.ISupportInitialize)(this.heightGroupBox_)).EndInit();
      this.heightGroupBox_.ResumeLayout(false);
      this.heightGroupBox_.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.heightGroupTxtBox_)).EndInit();
      this.heightGroupTxtBox_.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.ridgeHeight_)).EndInit();
      this.ResumeLayout(false);

    }


    /// <summary>
    /// Change ridge height
    /// </summary>
    protected override void ComputeData()
    {
      // Does nothing when the section's ridge height is within 0.0001 of the box. Support-height
      // mode shifts both sections by a difference. The other modes hand the absolute height to the
      // last crease, unless that crease is a verge. For the opposite section this happens only
      // when AutoSectionWidth is set, its last crease is not a verge and it has a ridge purlin.
      if (!Util.NearEqual(CurrSection.GetRidgeHeight(), ridgeHeight_.Value, 0.0001))
      {
        if (adjustDrawMode_ == eRidgeHeightAdjustPoint.eChangeSupportHeight)
        {
          // delta is the current height minus the target. For example, ridge 6.0 and box 5.5 give
          // 0.5, and that delta is applied to all supports in both sections.
          double delta = CurrSection.GetRidgeHeight() - ridgeHeight_.Value;

          CurrSection.MoveCompleteSupportHeights(delta);


          if (CurrSection.OppoSection != null)
            CurrSection.OppoSection.MoveCompleteSupportHeights(delta);
        }
        else
        {
          // Main roof
          if (CurrSection.LastCrease != null)
            if (!CurrSection.LastCrease.IsVerge)
              CurrSection.LastCrease.AdjustRidge_Height(adjustDrawMode_, ridgeHeight_.Value);

          // Opposite section
          if (CurrSection.OppoSection != null)
            if (CurrSection.AutoSectionWidth)
              if (!CurrSection.OppoSection.LastCrease.IsVerge)
                if (CurrSection.OppoSection.RidgePurlin != null)
                  CurrSection.OppoSection.LastCrease.AdjustRidge_Height(adjustDrawMode_, ridgeHeight_.Value);
        }
      }
    }


    /// <summary>
    /// Loads the current ridge height into the box and checks the button for the current mode. That
    /// check fires the button's handler, which refreshes only if the mode actually differs.
    /// </summary>
    protected override void ShowControls()
    {
      ridgeHeight_.Value = CurrSection.GetRidgeHeight();

      switch (adjustDrawMode_)
      {
        case eRidgeHeightAdjustPoint.eAdjustAtEave:
          chMeasAtEaveRadioB_.Checked = true;
          break;
        case eRidgeHeightAdjustPoint.eAdjustAtInferiorPurlin:
          chBeInfPurlinRadioB_.Checked = true;
          break;
        case eRidgeHeightAdjustPoint.eAdjustAtHeightAboutWall:
          chMeasAboutWallRadioB_.Checked = true;
          break;
        case eRidgeHeightAdjustPoint.eChangeSupportHeight:
          chSuppHeightRadioB_.Checked = true;
          break;
      }
    }


    /// <summary>
    /// Marks the reference point for the mode in semi-transparent orange red, using the last crease
    /// of each section. The eave point here uses Overhang. The method finishes with a blue arc at
    /// the ridge.
    /// </summary>
    protected override void DrawAdjustPoint()
    {
      switch (adjustDrawMode_)
      {
        case eRidgeHeightAdjustPoint.eAdjustAtEave:
          // The eave point is at x = LayerDistance - Overhang and y = EavesHeight of the last
          // crease.
          DrawArc(new Vector2((CurrSection.LastCrease.LayerDistance - CurrSection.LastCrease.Overhang),
                              CurrSection.LastCrease.EavesHeight),
                  Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B),
                  CurrSection.Mirroring, CurrSection.MirrorPosition);

          if (CurrSection.OppoSection != null)
            DrawArc(new Vector2((CurrSection.OppoSection.LastCrease.LayerDistance - CurrSection.OppoSection.LastCrease.Overhang),
                                CurrSection.OppoSection.LastCrease.EavesHeight),
                    Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B),
                    CurrSection.OppoSection.Mirroring, CurrSection.OppoSection.MirrorPosition);
          break;

        case eRidgeHeightAdjustPoint.eAdjustAtInferiorPurlin:
          if (CurrSection.LastCrease.InfPurlin != null)
            DrawArc(new Vector2(CurrSection.LastCrease.InfPurlin.GroundDist,
                                CurrSection.LastCrease.InfPurlin.SuppHeight + CurrSection.LastCrease.InfPurlin.Size.y),
                    Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B),
                    CurrSection.Mirroring, CurrSection.MirrorPosition);

          if (CurrSection.OppoSection != null)
          {
            if (CurrSection.OppoSection.LastCrease.InfPurlin != null)
              DrawArc(new Vector2(CurrSection.OppoSection.LastCrease.InfPurlin.GroundDist,
                                  CurrSection.OppoSection.LastCrease.InfPurlin.SuppHeight + CurrSection.OppoSection.LastCrease.InfPurlin.Size.y),
                      Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B),
                      CurrSection.OppoSection.Mirroring, CurrSection.OppoSection.MirrorPosition);
          }
          break;

        case eRidgeHeightAdjustPoint.eAdjustAtHeightAboutWall:
          DrawArc(new Vector2(CurrSection.LastCrease.LayerDistance,
                              CurrSection.LastCrease.GetCutPointHeight),
                  Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B),
                  CurrSection.Mirroring, CurrSection.MirrorPosition);

          if (CurrSection.OppoSection != null)
            DrawArc(new Vector2(CurrSection.OppoSection.LastCrease.LayerDistance,
                                CurrSection.OppoSection.LastCrease.GetCutPointHeight),
                    Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B),
                    CurrSection.OppoSection.Mirroring, CurrSection.OppoSection.MirrorPosition);
          break;

        case eRidgeHeightAdjustPoint.eChangeSupportHeight:
          {
            // A vertical arrow at x = 0, at the middle of the section's inferior purlin.
            DrawArrow(new Vector2(0.0, (CurrSection.InferiorPurlin.SuppHeight + CurrSection.InferiorPurlin.Size.y / 2.0)),
                      Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B),
                      CurrSection.Mirroring, CurrSection.MirrorPosition, Util.DegreesToRadians(90.0));

            if (CurrSection.OppoSection != null)
              DrawArrow(new Vector2(0.0, CurrSection.OppoSection.InferiorPurlin.SuppHeight + CurrSection.OppoSection.InferiorPurlin.Size.y / 2.0),
                        Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B),
                        CurrSection.OppoSection.Mirroring, CurrSection.OppoSection.MirrorPosition, Util.DegreesToRadians(90.0));
          }
          break;
      }

      // Arc for ridge height
      DrawArc(new Vector2(CurrSection.LastCrease.LayerDistance + CurrSection.LastCrease.SectionWidth,
                          CurrSection.LastCrease.SectionHeight + CurrSection.LastCrease.GetCutPointHeight),
              Color.FromArgb(100, Color.FromArgb(100, 130, 130, 255)), 
              CurrSection.Mirroring, CurrSection.MirrorPosition);
    }

    #endregion


    #region Event Handlers

    /// <summary>
    /// Disables the inferior purlin mode when either section has more than one crease and either
    /// its last crease has no garret roof purlin or the crease before it has no purlins. A section
    /// with a single crease never disables it.
    /// </summary>
    private void AdjustRidgeHeightDialog_Load(object sender, EventArgs e)
    {
      if (CurrSection.RoofCreases.Count != 1)
      {
        if (!CurrSection.LastCrease.WithGarretRoofPurlin || CurrSection.RoofCreases[CurrSection.RoofCreases.Count - 2].Purlins.Count == 0)
          chBeInfPurlinRadioB_.Enabled = false;
      }

      if (CurrSection.OppoSection != null)
      {
        if (CurrSection.OppoSection.RoofCreases.Count != 1)
        {
          if (!CurrSection.OppoSection.LastCrease.WithGarretRoofPurlin || CurrSection.OppoSection.RoofCreases[CurrSection.OppoSection.RoofCreases.Count - 2].Purlins.Count == 0)
            chBeInfPurlinRadioB_.Enabled = false;
        }
      }

      // With setControls_ false, ShowControls still replaces the box with the current ridge
      // height, and UpdateAdjustDialog is not called again here.
      ShowControls();

      if (setControls_)
        UpdateAdjustDialog();
    }


    /// <summary>
    /// Each handler refreshes only when its button becomes checked and the mode actually changes.
    /// This way ShowControls re-checking the current mode's button causes no extra refresh.
    /// </summary>
    private void chMeasAtEaveRadioB__CheckedChanged(object sender, EventArgs e)
    {
      if (chMeasAtEaveRadioB_.Checked == true)
      {
        if (adjustDrawMode_ != eRidgeHeightAdjustPoint.eAdjustAtEave)
        {
          adjustDrawMode_ = eRidgeHeightAdjustPoint.eAdjustAtEave;
          UpdateAdjustDialog();
        }
      }
    }

    private void infPurlinRadioB_Click(object sender, EventArgs e)
    {
      if (chBeInfPurlinRadioB_.Checked == true)
      {
        if (adjustDrawMode_ != eRidgeHeightAdjustPoint.eAdjustAtInferiorPurlin)
        {
          adjustDrawMode_ = eRidgeHeightAdjustPoint.eAdjustAtInferiorPurlin;
          UpdateAdjustDialog();
        }
      }
    }

    private void chMeasAboutWallRadioB__CheckedChanged(object sender, EventArgs e)
    {
      if (chMeasAboutWallRadioB_.Checked == true)
      {
        if (adjustDrawMode_ != eRidgeHeightAdjustPoint.eAdjustAtHeightAboutWall)
        {
          adjustDrawMode_ = eRidgeHeightAdjustPoint.eAdjustAtHeightAboutWall;
          UpdateAdjustDialog();
        }
      }
    }


    private void chSuppHeightRadioB__CheckedChanged(object sender, EventArgs e)
    {
      if (chSuppHeightRadioB_.Checked == true)
      {
        if (adjustDrawMode_ != eRidgeHeightAdjustPoint.eChangeSupportHeight)
        {
          adjustDrawMode_ = eRidgeHeightAdjustPoint.eChangeSupportHeight;
          UpdateAdjustDialog();
        }
      }
    }

    /// <summary>
    /// Refreshes after the user leaves the height box, so the typed value takes effect then.
    /// </summary>
    private void ridgeHeight__Leave(object sender, EventArgs e)
    {
      UpdateAdjustDialog();
    }

    #endregion


    #region Variable declaration

    /// <summary>
    /// true when opened for editing, false when opened with a requested height. Only the Load
    /// handler reads it.
    /// </summary>
    private bool setControls_;
    private UltraGroupBox heightGroupBox_;
    private UltraGroupBox heightGroupTxtBox_;
    private UltraLabel eavesHeightLabel_;
    private RadioButton chSuppHeightRadioB_;
    private RadioButton chBeInfPurlinRadioB_;
    private RadioButton chMeasAtEaveRadioB_;
    private RadioButton chMeasAboutWallRadioB_;
    private BatiNumericBox ridgeHeight_;

    private System.ComponentModel.Container components = null;
    /// <summary>
    /// The ridge adjustment mode chosen by the radio buttons. ComputeData, ShowControls and
    /// DrawAdjustPoint all switch on it.
    /// </summary>
    private eRidgeHeightAdjustPoint adjustDrawMode_;

    #endregion
  }
}
