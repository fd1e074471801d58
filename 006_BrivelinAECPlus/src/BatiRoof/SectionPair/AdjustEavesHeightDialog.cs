// Brivelin.AECPlus.BatiRoof.SectionPair.AdjustEavesHeightDialog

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
  /// Lets the user change the eaves height of one crease, chosen by creaseIndex_, in the current
  /// section. The same change can also go to the crease with that index in the opposite section.
  /// The checked radio button sets adjustDrawMode_, which decides how ComputeData applies the new
  /// height and which reference point DrawAdjustPoint marks.
  /// </summary>
  public class AdjustEavesHeightDialog : BaseAdjustHeightDialog
  {
    #region Constructors

    /// <summary>
    /// Used for editing. setControls_ is true, so the Load handler calls UpdateAdjustDialog after
    /// ShowControls has loaded the crease's current eaves height into the box.
    /// </summary>
    public AdjustEavesHeightDialog(SectionPairCalculator pairCalc, eSectionType secType, int creaseIndex)
      : base(pairCalc, secType)
    {
      // The index is stored before InitializeComponent because CurrCrease and OppoCrease read it
      // as soon as any handler runs.
      creaseIndex_ = creaseIndex;
      InitializeComponent();
      setControls_ = true;
    }


    /// <summary>
    /// Used with a requested height. setControls_ is false, so the Load handler puts the requested
    /// height back after ShowControls has overwritten the box with the crease's current height.
    /// </summary>
    public AdjustEavesHeightDialog(SectionPairCalculator pairCalc, double targetHeight, int creaseIndex)
      : base(pairCalc)
    {
      creaseIndex_ = creaseIndex;
      InitializeComponent();
      setControls_ = false;

      // Set after InitializeComponent, which would otherwise leave the box at its designer value
      // of 1.0, and before UpdateAdjustDialog so that call sees the requested height.
      eavesHeight_.Value = targetHeight;
      UpdateAdjustDialog();
    }

    #endregion


    #region Protected methods

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }


    protected void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AdjustEavesHeightDialog));
      this.heightGroupBox_ = new Infragistics.Win.Misc.UltraGroupBox();
      this.chSuppHeightRadioB_ = new System.Windows.Forms.RadioButton();
      this.chMeasAboutWallRadioB_ = new System.Windows.Forms.RadioButton();
      this.chBeInfPurlinRadioB_ = new System.Windows.Forms.RadioButton();
      this.chProjRadioB_ = new System.Windows.Forms.RadioButton();
      this.chMeasAtRidgeRadioB_ = new System.Windows.Forms.RadioButton();
      this.heightGroupTxtBox_ = new Infragistics.Win.Misc.UltraGroupBox();
      this.eavesHeight_ = new Brivelin.AECPlus.Tools.BatiNumericBox();
      this.eavesHeightLabel_ = new System.Windows.Forms.Label();
      this.oppoModifCheckBox_ = new System.Windows.Forms.CheckBox();
      ((System.ComponentModel.ISupportInitialize)(this.heightGroupBox_)).BeginInit();
      this.heightGroupBox_.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.heightGroupTxtBox_)).BeginInit();
      this.heightGroupTxtBox_.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.eavesHeight_)).BeginInit();
      this.SuspendLayout();
      this.heightGroupBox_.Controls.Add(this.chSuppHeightRadioB_);
      this.heightGroupBox_.Controls.Add(this.chMeasAboutWallRadioB_);
      this.heightGroupBox_.Controls.Add(this.chBeInfPurlinRadioB_);
      this.heightGroupBox_.Controls.Add(this.chProjRadioB_);
      this.heightGroupBox_.Controls.Add(this.chMeasAtRidgeRadioB_);
      resources.ApplyResources(this.heightGroupBox_, "heightGroupBox_");
      this.heightGroupBox_.Name = "heightGroupBox_";
      resources.ApplyResources(this.chSuppHeightRadioB_, "chSuppHeightRadioB_");
      this.chSuppHeightRadioB_.Name = "chSuppHeightRadioB_";
      this.chSuppHeightRadioB_.UseVisualStyleBackColor = true;
      this.chSuppHeightRadioB_.CheckedChanged += new System.EventHandler(this.suppHeightRadioB_Click);
      resources.ApplyResources(this.chMeasAboutWallRadioB_, "chMeasAboutWallRadioB_");
      this.chMeasAboutWallRadioB_.Name = "chMeasAboutWallRadioB_";
      this.chMeasAboutWallRadioB_.UseVisualStyleBackColor = true;
      this.chMeasAboutWallRadioB_.CheckedChanged += new System.EventHandler(this.aboutWallRadioB_Click);
      resources.ApplyResources(this.chBeInfPurlinRadioB_, "chBeInfPurlinRadioB_");
      this.chBeInfPurlinRadioB_.Name = "chBeInfPurlinRadioB_";
      this.chBeInfPurlinRadioB_.UseVisualStyleBackColor = true;
      this.chBeInfPurlinRadioB_.CheckedChanged += new System.EventHandler(this.infPurlinRadioB_Click);
      resources.ApplyResources(this.chProjRadioB_, "chProjRadioB_");
      this.chProjRadioB_.Name = "chProjRadioB_";
      this.chProjRadioB_.UseVisualStyleBackColor = true;
      this.chProjRadioB_.CheckedChanged += new System.EventHandler(this.projRadioB_Click);
      resources.ApplyResources(this.chMeasAtRidgeRadioB_, "chMeasAtRidgeRadioB_");
      this.chMeasAtRidgeRadioB_.Checked = true;
      this.chMeasAtRidgeRadioB_.Name = "chMeasAtRidgeRadioB_";
      this.chMeasAtRidgeRadioB_.TabStop = true;
      this.chMeasAtRidgeRadioB_.UseVisualStyleBackColor = true;
      this.chMeasAtRidgeRadioB_.CheckedChanged += new System.EventHandler(this.chMeasAtRidgeRadioB__CheckedChanged);
      this.heightGroupTxtBox_.Controls.Add(this.eavesHeight_);
      this.heightGroupTxtBox_.Controls.Add(this.eavesHeightLabel_);
      resources.ApplyResources(this.heightGroupTxtBox_, "heightGroupTxtBox_");
      this.heightGroupTxtBox_.Name = "heightGroupTxtBox_";
      this.eavesHeight_.BackColor = Color.Transparent;
      this.eavesHeight_.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Length;
      this.eavesHeight_.DecimalPlaces = 3;
      resources.ApplyResources(this.eavesHeight_, "eavesHeight_");
      this.eavesHeight_.MaxValue = 9999.0;
      this.eavesHeight_.MinValue = -9999.0;
      this.eavesHeight_.Name = "eavesHeight_";
      this.eavesHeight_.RoundValue = false;
      this.eavesHeight_.Value = 1.0;
      this.eavesHeight_.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
      this.eavesHeight_.Leave += new System.EventHandler(this.eavesHeight__Leave);
      resources.ApplyResources(this.eavesHeightLabel_, "eavesHeightLabel_");
      this.eavesHeightLabel_.Name = "eavesHeightLabel_";
      resources.ApplyResources(this.oppoModifCheckBox_, "oppoModifCheckBox_");
      this.oppoModifCheckBox_.Name = "oppoModifCheckBox_";
      this.oppoModifCheckBox_.UseVisualStyleBackColor = true;
      this.oppoModifCheckBox_.CheckedChanged += new System.EventHandler(this.OppoModifCheckBox_CheckedChanged);
      resources.ApplyResources(this, "$this");
      this.Controls.Add(this.oppoModifCheckBox_);
      this.Controls.Add(this.heightGroupTxtBox_);
      this.Controls.Add(this.heightGroupBox_);
      this.Name = "AdjustEavesHeightDialog";
      this.Load += new System.EventHandler(this.AdjustEavesHeightDialog_Load);
      ((System.ComponentModel.ISupportInitialize)(this.heightGroupBox_)).EndInit();
      this.heightGroupBox_.ResumeLayout(false);
      this.heightGroupBox_.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.heightGroupTxtBox_)).EndInit();
      this.heightGroupTxtBox_.ResumeLayout(false);
      this.heightGroupTxtBox_.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.eavesHeight_)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();

    }


    /// <summary>
    /// Applies the height in the box to the current crease and, when OppoCrease is not null, to the
    /// opposite crease. Nothing changes when the two heights are within 0.0001.
    /// </summary>
    protected override void ComputeData()
    {
      if (!Util.NearEqual(CurrCrease.EavesHeight, eavesHeight_.Value, 0.0001))
      {
        // value is the current height minus the requested height. For example, current 2.5 and box
        // 2.0 give 0.5. The two "Change..." modes pass this difference; the other modes pass the
        // absolute height from the box instead.
        double value = CurrCrease.EavesHeight - eavesHeight_.Value;

        // Moves the inferior purlin supports of both creases by the difference.
        if (adjustDrawMode_ == eEavesHeightAdjustPoint.eChangeSupportHeight)
        {
          if (CurrCrease != null)
            CurrCrease.MoveInfPurlinSuppHeight(value);

          if (OppoCrease != null)
            OppoCrease.MoveInfPurlinSuppHeight(value);
        }
        else if (adjustDrawMode_ == eEavesHeightAdjustPoint.eChangeProjection)
        {
          // Recomputes the overhang of both creases from the difference instead of moving
          // supports.
          if (CurrCrease != null)
            CurrCrease.CalcOverhangOnEaveMove(value);
          if (OppoCrease != null)
            OppoCrease.CalcOverhangOnEaveMove(value);
        }
        else
        {
          // Covers ridge, inferior purlin and about-wall: the crease gets the mode and the
          // absolute height and works out its own geometry.
          if (CurrCrease != null)
            CurrCrease.AdjustEave_Height(adjustDrawMode_, eavesHeight_.Value);
          if (OppoCrease != null)
            OppoCrease.AdjustEave_Height(adjustDrawMode_, eavesHeight_.Value);
        }
      }
    }


    /// <summary>
    /// Loads the crease's current eaves height, then checks the radio button matching
    /// adjustDrawMode_. Checking it fires that button's CheckedChanged handler, which calls
    /// UpdateAdjustDialog. For an unmatched mode the method returns and leaves the radio buttons
    /// unchanged.
    /// </summary>
    protected override void ShowControls()
    {
      eavesHeight_.Value = CurrCrease.GetEavesHeight();

      switch (adjustDrawMode_)
      {
        case eEavesHeightAdjustPoint.eAdjustAtRidge:
          chMeasAtRidgeRadioB_.Checked = true;
          break;
        case eEavesHeightAdjustPoint.eAdjustAtInferiorPurlin:
          chBeInfPurlinRadioB_.Checked = true;
          break;
        case eEavesHeightAdjustPoint.eAdjustAtHeightAboutWall:
          chMeasAboutWallRadioB_.Checked = true;
          break;
        case eEavesHeightAdjustPoint.eChangeSupportHeight:
          chSuppHeightRadioB_.Checked = true;
          break;
        case eEavesHeightAdjustPoint.eChangeProjection:
          chProjRadioB_.Checked = true;
          break;
        default:
          return;
      }
    }


    /// <summary>
    /// Draws the points to be modified
    /// </summary>
    protected override void DrawAdjustPoint()
    {
      // For each mode it marks the reference point with a semi-transparent (alpha 100) orange-red
      // arc or arrow. Points on the opposite crease use the opposite section's mirroring. After
      // the switch, a blue upward arrow always marks each eave tip.
      switch (adjustDrawMode_)
      {
        case eEavesHeightAdjustPoint.eAdjustAtRidge:
          // The ridge point is at x = LayerDistance + SectionWidth and y = SectionHeight + cut
          // point height.
          DrawArc(new Vector2(CurrCrease.LayerDistance + CurrCrease.SectionWidth,
                              CurrCrease.SectionHeight + CurrCrease.GetCutPointHeight),
                  Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B), 
                  CurrSection.Mirroring, CurrSection.MirrorPosition);
          break;

        case eEavesHeightAdjustPoint.eAdjustAtInferiorPurlin:
          // The arc sits on top of the inferior purlin, at SuppHeight + Size.y. It is skipped when
          // the crease has no inferior purlin.
          if (CurrCrease.InfPurlin != null)
            DrawArc(new Vector2(CurrCrease.InfPurlin.GroundDist,
                                CurrCrease.InfPurlin.SuppHeight + CurrCrease.InfPurlin.Size.y),
                    Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B), 
                    CurrSection.Mirroring, CurrSection.MirrorPosition);

          if (OppoCrease != null)
          {
            if (OppoCrease.InfPurlin != null)
              DrawArc(new Vector2(OppoCrease.InfPurlin.GroundDist,
                                  OppoCrease.InfPurlin.SuppHeight + OppoCrease.InfPurlin.Size.y),
                      Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B), 
                      CurrSection.OppoSection.Mirroring, CurrSection.OppoSection.MirrorPosition);
          }
          break;

        case eEavesHeightAdjustPoint.eAdjustAtHeightAboutWall:
          DrawArc(new Vector2((CurrCrease.LayerDistance),
                              CurrCrease.GetCutPointHeight),
                  Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B), 
                  CurrSection.Mirroring, CurrSection.MirrorPosition);

          if (OppoCrease != null)
            DrawArc(new Vector2((OppoCrease.LayerDistance),
                                OppoCrease.GetCutPointHeight),
                    Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B), 
                    CurrSection.OppoSection.Mirroring, CurrSection.OppoSection.MirrorPosition);
          break;

        case eEavesHeightAdjustPoint.eChangeSupportHeight:
          {
            // A vertical arrow (90 degrees) at x = 0, at half the purlin's height above its
            // support.
            if (CurrCrease.InfPurlin != null)
              DrawArrow(new Vector2(0.0, CurrCrease.InfPurlin.SuppHeight + CurrCrease.InfPurlin.Size.y / 2.0),
                        Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B), 
                        CurrSection.Mirroring, CurrSection.MirrorPosition, Util.DegreesToRadians(90.0));

            if (OppoCrease != null)
            {
              if (OppoCrease.InfPurlin != null)
                DrawArrow(new Vector2(0.0, OppoCrease.InfPurlin.SuppHeight + OppoCrease.InfPurlin.Size.y / 2.0),
                          Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B), 
                          CurrSection.OppoSection.Mirroring, CurrSection.OppoSection.MirrorPosition, Util.DegreesToRadians(90.0));
            }
          }
          break;

        case eEavesHeightAdjustPoint.eChangeProjection:
          {
            // The arrow lies along the roof pitch, halfway across the projection. For example,
            // LayerDistance 5 and Projection 1 give x = 4.5. Its y is the cut point height lowered
            // by half of LayerHeight - EavesHeight.
            if (CurrCrease.InfPurlin != null)
              DrawArrow(new Vector2(CurrCrease.LayerDistance - CurrCrease.Projection / 2.0,
                                    CurrCrease.GetCutPointHeight - (CurrCrease.LayerHeight - CurrCrease.EavesHeight) / 2.0),
                        Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B), 
                        CurrSection.Mirroring, CurrSection.MirrorPosition, CurrCrease.Pitch);

            if (OppoCrease != null)
            {
              if (OppoCrease.InfPurlin != null)
                DrawArrow(new Vector2(OppoCrease.LayerDistance - OppoCrease.Projection / 2.0,
                                      OppoCrease.GetCutPointHeight - (OppoCrease.LayerHeight - OppoCrease.EavesHeight) / 2.0),
                          Color.FromArgb(100, Color.OrangeRed.R, Color.OrangeRed.G, Color.OrangeRed.B), 
                          CurrSection.OppoSection.Mirroring, CurrSection.OppoSection.MirrorPosition, OppoCrease.Pitch);
            }
          }
          break;
      }


      // The eave tip is at x = LayerDistance - Projection and y = EavesHeight, and it is drawn in
      // every mode.
      DrawArrow(new Vector2((CurrCrease.LayerDistance - CurrCrease.Projection),
                            CurrCrease.EavesHeight),
                Color.FromArgb(100, 130, 130, 255),
                CurrSection.Mirroring, CurrSection.MirrorPosition, Util.DegreesToRadians(90.0));

      if (OppoCrease != null)
      {
        DrawArrow(new Vector2((OppoCrease.LayerDistance - OppoCrease.Projection),
                              OppoCrease.EavesHeight),
                  Color.FromArgb(100, 130, 130, 255),
                  CurrSection.OppoSection.Mirroring, CurrSection.OppoSection.MirrorPosition, Util.DegreesToRadians(90.0));
      }
    }

    #endregion


    #region Properties

    /// <summary>
    /// Null when creaseIndex_ is outside 0..Count-1. For example, with 3 creases only indices 0 to
    /// 2 return a crease.
    /// </summary>
    private Crease CurrCrease
    {
      get
      {
        int lastIndex = CurrSection.RoofCreases.Count - 1;
        if (creaseIndex_ >= 0 && creaseIndex_ <= lastIndex)
          return CurrSection.RoofCreases[creaseIndex_] as Crease;
        else
          return null;
      }
    }

    /// <summary>
    /// Non-null only when an opposite section exists, oppoModifCheckBox_ is checked, and
    /// creaseIndex_ is within that section's creases. Unchecking the box therefore limits both
    /// ComputeData and the drawing to the current crease.
    /// </summary>
    private Crease OppoCrease
    {
      get
      {
        if (CurrSection.OppoSection != null)
          if (oppoModifCheckBox_.Checked)
          {
            int lastIndex = CurrSection.OppoSection.RoofCreases.Count - 1;
            if (creaseIndex_ >= 0 && creaseIndex_ <= lastIndex)
              return CurrSection.OppoSection.RoofCreases[creaseIndex_] as Crease;
          }

        return null;
      }
    }

    #endregion


    #region Events handlers

    /// <summary>
    /// Checking one radio button also unchecks the previous one, and both fire CheckedChanged. The
    /// Checked test makes only the newly checked button change the mode and refresh. The four
    /// handlers below follow the same pattern.
    /// </summary>
    private void chMeasAtRidgeRadioB__CheckedChanged(object sender, EventArgs e)
    {
      if (chMeasAtRidgeRadioB_.Checked)
      {
        adjustDrawMode_ = eEavesHeightAdjustPoint.eAdjustAtRidge;
        UpdateAdjustDialog();
      }
    }

    private void infPurlinRadioB_Click(object sender, EventArgs e)
    {
      if (chBeInfPurlinRadioB_.Checked)
      {
        adjustDrawMode_ = eEavesHeightAdjustPoint.eAdjustAtInferiorPurlin;
        UpdateAdjustDialog();
      }
    }

    private void aboutWallRadioB_Click(object sender, EventArgs e)
    {
      if (chMeasAboutWallRadioB_.Checked)
      {
        adjustDrawMode_ = eEavesHeightAdjustPoint.eAdjustAtHeightAboutWall;
        UpdateAdjustDialog();
      }
    }

    private void projRadioB_Click(object sender, EventArgs e)
    {
      if (chProjRadioB_.Checked)
      {
        adjustDrawMode_ = eEavesHeightAdjustPoint.eChangeProjection;
        UpdateAdjustDialog();
      }
    }

    private void suppHeightRadioB_Click(object sender, EventArgs e)
    {
      if (chSuppHeightRadioB_.Checked)
      {
        adjustDrawMode_ = eEavesHeightAdjustPoint.eChangeSupportHeight;
        UpdateAdjustDialog();
      }
    }

    /// <summary>
    /// Refreshes once the user leaves the height box, so a typed value takes effect on leaving the
    /// box rather than on each keystroke.
    /// </summary>
    private void eavesHeight__Leave(object sender, EventArgs e)
    {
      UpdateAdjustDialog();
    }

    /// <summary>
    /// Toggling the box changes whether OppoCrease returns a crease, so the dialog refreshes to add
    /// or drop the opposite side.
    /// </summary>
    private void OppoModifCheckBox_CheckedChanged(object sender, EventArgs e)
    {
      UpdateAdjustDialog();
    }

    /// <summary>
    /// Disables the unavailable options and updates screen
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void AdjustEavesHeightDialog_Load(object sender, EventArgs e)
    {
      // The opposite-section option can be changed only for the first crease. Disabling the box
      // keeps its current checked state.
      if (creaseIndex_ != 0) // if we are not on the first roof creas
      {
        oppoModifCheckBox_.Enabled = false;
      }

      // Without an inferior purlin, the two modes that depend on it are switched off.
      if (CurrCrease.InfPurlin == null)
      {
        chSuppHeightRadioB_.Enabled = false;
        chBeInfPurlinRadioB_.Enabled = false;
      }

      // ShowControls checks a radio button, and its CheckedChanged handler may already call
      // UpdateAdjustDialog before the guarded call below. A preset target height is kept.
      double presetHeight = eavesHeight_.Value;
      ShowControls();
      if (setControls_)
      {
        UpdateAdjustDialog();
      }
      else
      {
        eavesHeight_.Value = presetHeight;
      }
    }

    #endregion


    #region Variable declarations

    /// <summary>
    /// true when the dialog was opened for editing, false when it was opened with a requested
    /// height. Only the Load handler reads it.
    /// </summary>
    private bool setControls_;
    private UltraGroupBox heightGroupBox_;
    private UltraGroupBox heightGroupTxtBox_;
    private RadioButton chSuppHeightRadioB_;
    private RadioButton chBeInfPurlinRadioB_;
    private RadioButton chProjRadioB_;
    private RadioButton chMeasAtRidgeRadioB_;
    private RadioButton chMeasAboutWallRadioB_;
    private CheckBox oppoModifCheckBox_;
    private BatiNumericBox eavesHeight_;
    private Label eavesHeightLabel_;
    private int creaseIndex_;
    private System.ComponentModel.Container components = null;
    /// <summary>
    /// The adjustment mode chosen through the radio buttons. ComputeData, ShowControls and
    /// DrawAdjustPoint all switch on it.
    /// </summary>
    private eEavesHeightAdjustPoint adjustDrawMode_;

    #endregion
  }
}
