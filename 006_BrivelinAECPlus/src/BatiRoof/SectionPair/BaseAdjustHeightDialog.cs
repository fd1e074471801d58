/*
 * Provides a dialog base that edits one section of a section pair held by a SectionPairCalculator
 * and shows the result in two sketches. The two calculator constructors run ComputeSection and
 * then snapshot the left section and, if present, the right section. ResetSections writes that
 * snapshot back at the start of every UpdateAdjustDialog pass and when the dialog is cancelled.
 * Derived classes plug into the fixed UpdateAdjustDialog order (reset, ComputeData, redraw,
 * ShowControls) through empty virtual methods. DrawAdjustPoint lets them add primitives to the
 * dynamic sketch after the calculator has filled it.
 */
using System;
using Brivelin.AECPlus.Tools;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Sketches;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Elements.Roof;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using System.Drawing;
using Brivelin.CyGUI.Drawing;
using Infragistics.Win.Misc;

namespace Brivelin.AECPlus.BatiRoof.SectionPair
{
	[Serializable()]

	public abstract class BaseAdjustHeightDialog : CyDialog
	{
		private SectionPairCalculator pairCalc = null;
		/// <summary>
		/// These are clones taken right after ComputeSection. initOppoSec stays null when the
		/// calculator has no right section, and ResetSections then restores only the left one.
		/// </summary>
		private Section initSec = null;
		private Section initOppoSec = null;
		private eSectionType currSecType = eSectionType.eLeft;

		private System.Windows.Forms.RichTextBox rtbInfo;
		private SketchRoofSurfaces sketchRoofSurface;
		private SketchDynamic sketchDynamic;

		protected SectionPairCalculator PairCalc
		{
			get
			{
				return pairCalc;
			}
		}
		/// <summary>
		/// Follows currSecType, so derived code reads the left or right section of the shared
		/// calculator depending on how the dialog was constructed.
		/// </summary>
		protected Section CurrSection
		{
			get
			{
				return this.PairCalc.GetSection(this.currSecType);
			}
		}

		#region Constructor and destructor
		/// <summary>
		/// Leaves initSec null, so ResetSections, and with it UpdateAdjustDialog and a cancelled
		/// close, need one of the calculator constructors.
		/// </summary>
		public BaseAdjustHeightDialog()
		{
			this.currSecType = eSectionType.eLeft;
			this.pairCalc = new SectionPairCalculator();
			InitializeComponent();
		}
		public BaseAdjustHeightDialog (SectionPairCalculator pairCalc, eSectionType secType)
		{
			this.currSecType = secType;
			this.pairCalc = pairCalc;
			bool ok = pairCalc.ComputeSection();  //  call needed for pitch and MinHeight initialization
			// The snapshot is taken after ComputeSection, so restoring it keeps the initialised
			// pitch and MinHeight.
			this.initSec = PairCalc.mSecLeft.Clone() as Section;
			if (PairCalc.mSecRight != null)
			{
				initOppoSec = (PairCalc.mSecRight as Section).Clone() as Section;
			}
			InitializeComponent();
			// Must follow InitializeComponent, because the sketch controls it configures are
			// created there.
			FillDrawControlls();
		}
		public BaseAdjustHeightDialog(SectionPairCalculator pairCalc)
		{
			this.currSecType = eSectionType.eLeft;
			// An exchanged pair makes the right section the one being edited.
			if (pairCalc.mSectionExchanged) this.currSecType = eSectionType.eRight;
			this.pairCalc = pairCalc;
			bool ok = pairCalc.ComputeSection();  //  call needed for pitch and MinHeight initialization
			this.initSec = PairCalc.mSecLeft.Clone() as Section;
			if (PairCalc.mSecRight != null)
			{
				initOppoSec = (PairCalc.mSecRight as Section).Clone() as Section;
			}
			InitializeComponent();
			FillDrawControlls();
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		protected void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseAdjustHeightDialog));
			this.rtbInfo = new System.Windows.Forms.RichTextBox();
			this.sketchRoofSurface = new Brivelin.AECPlus.Tools.SketchRoofSurfaces();
			this.sketchDynamic = new Brivelin.CyGUI.Sketches.SketchDynamic();
			this.SuspendLayout();
			//
			// rtbInfo
			//
			this.rtbInfo.BackColor = System.Drawing.SystemColors.Control;
			this.rtbInfo.BorderStyle = System.Windows.Forms.BorderStyle.None;
			resources.ApplyResources(this.rtbInfo, "rtbInfo");
			this.rtbInfo.Name = "rtbInfo";
			this.rtbInfo.ReadOnly = true;
			//
			// sketchRoofSurface
			//
			resources.ApplyResources(this.sketchRoofSurface, "sketchRoofSurface");
			this.sketchRoofSurface.BackColor = System.Drawing.Color.White;
			this.sketchRoofSurface.DecimalPlaces = 3;
			this.sketchRoofSurface.Name = "sketchRoofSurface";
			this.sketchRoofSurface.OppoSectionSurfaceColor = System.Drawing.Color.DarkRed;
			this.sketchRoofSurface.RoofLineColor = System.Drawing.Color.White;
			this.sketchRoofSurface.RoofSurfaceColor = System.Drawing.Color.DarkRed;
			this.sketchRoofSurface.SectionExchanged = false;
			this.sketchRoofSurface.SectionSurfaceColor = System.Drawing.Color.Firebrick;
			this.sketchRoofSurface.VirtualSize = new System.Drawing.Size(226, 224);
			this.sketchRoofSurface.WithArrows = false;
			this.sketchRoofSurface.WorldHeight = 100;
			this.sketchRoofSurface.WorldWidth = 100;
			//
			// sketchDynamic
			//
			resources.ApplyResources(this.sketchDynamic, "sketchDynamic");
			this.sketchDynamic.BackColor = System.Drawing.Color.White;
			this.sketchDynamic.DecimalPlaces = 3;
			this.sketchDynamic.Name = "sketchDynamic";
			this.sketchDynamic.VirtualSize = new System.Drawing.Size(562, 498);
			//
			// AdjustHeightDialog
			//
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.rtbInfo);
			this.Controls.Add(this.sketchRoofSurface);
			this.Controls.Add(this.sketchDynamic);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Name = "AdjustHeightDialog";
			this.FinishingDialog += new CyFinishDialogEventHandler(AdjustHeightDialog_FinishingDialog); ;



			this.Controls.SetChildIndex(this.sketchDynamic, 0);
			this.Controls.SetChildIndex(this.sketchRoofSurface, 0);
			this.Controls.SetChildIndex(this.rtbInfo, 0);
			this.ResumeLayout(false);


		}
		#endregion
		#endregion
		#region public methods
		#endregion
		#region protected methods
		 
		
		protected void UpdateAdjustDialog()
		{
			// Resetting first makes each pass compute from the snapshot instead of from the
			// previous pass's output.
			ResetSections();
			ComputeData();
			UpdateSketchControls();
			ShowControls();

		}
		#endregion
		#region event-methods
		protected void ResetSections ()
		{
			initSec.CopyValuesTo(PairCalc.mSecLeft as RoofSection);
			(PairCalc.mSecLeft as Section).SetParents();
			if (initOppoSec != null)
			{
				initOppoSec.CopyValuesTo(PairCalc.mSecRight as RoofSection);
				(PairCalc.mSecRight as Section).SetParents();
			}
		}
		protected void AdjustHeightDialog_FinishingDialog(object sender, CyFinishDialogEventArgs e)
		{
			// Failures are logged at debug level and not rethrown, so closing the dialog is never
			// blocked here.
			try
			{
				// Only Cancel restores the snapshot; any other result leaves the edited sections
				// in the calculator.
				if (e.Result == DialogResult.Cancel)
				{
					ResetSections();
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Draws a disc of radius 0.5, approximated by 100 segments, and a translucent disc of
		/// radius 0.08 at the same centre. Both are flipped horizontally around mirrorPos when
		/// mirroring is set.
		/// </summary>
		protected void DrawArc (Vector2 center, Color fillColor, bool mirroring, double mirrorPos)
		{
			Poly2 middleArc = new Circle2(center, 0.5).Discretize(100);
			PairMath.MirroringHor(mirroring, mirrorPos, middleArc);
			SketchPolygon middleKreisbogenSectionRight = new SketchPolygon(sketchDynamic, middleArc);
			middleKreisbogenSectionRight.Filling.FillColor = fillColor;
			middleKreisbogenSectionRight.Filling.FillStyle = FillStyle.Solid;
			middleKreisbogenSectionRight.LineProps.Width = 1;
			int middleResult = sketchDynamic.AddPrimitive(middleKreisbogenSectionRight);

			Poly2 middleCentreDauerArc = new Circle2(center, 0.08).Discretize();
			PairMath.MirroringHor(mirroring, mirrorPos, middleCentreDauerArc);
			SketchPolygon middleCentreDauer = new SketchPolygon(sketchDynamic, middleCentreDauerArc);
			// Alpha 80 of 255 keeps the inner disc see-through over the outer one.
			middleCentreDauer.Filling.FillColor = Color.FromArgb(80,
														Color.Turquoise.R,
														Color.Turquoise.G,
														Color.Turquoise.B);
			middleCentreDauer.Filling.FillStyle = FillStyle.Solid;
			middleCentreDauer.LineProps.Width = 1;
			int middleCenterDauerResult = sketchDynamic.AddPrimitive(middleCentreDauer);
		}
		protected void DrawArrow(Vector2 center, Color col, bool mirroring, double mirrorPos, double pitch)
		{
			Poly2 middleArrow = new Poly2();
			middleArrow.Scale(PairMath.GetMeasureFaktor(CurrSection.CeilingWidth), PairMath.GetMeasureFaktor(CurrSection.CeilingWidth));
			// The arrow is built from the centre and the negated pitch, then mirrored the same way
			// as the arcs.
			middleArrow = PairMath.CreateDoubleArrow(center, -pitch);
			PairMath.MirroringHor(mirroring, mirrorPos, middleArrow);
			SketchPolygon middleArrowSectionRight = new SketchPolygon(sketchDynamic, middleArrow);
			middleArrowSectionRight.Filling.FillColor = col;
			middleArrowSectionRight.Filling.FillStyle = FillStyle.Solid;
			middleArrowSectionRight.LineProps.Width = 1;
			int middleResult = sketchDynamic.AddPrimitive(middleArrowSectionRight);
		}
		protected void UpdateSketchControls()
		{
			PairCalc.CreateSectionPair(-1, -1);
			PairCalc.UpdateSketchDynamic(sketchDynamic);
			// Runs after UpdateSketchDynamic so the derived adjust point lands on top of what the
			// calculator drew.
			DrawAdjustPoint();
			// The roof buffer takes the current sections before the surface sketch is refreshed
			// from it.
			PairCalc.mTheRoofBuffer.ChangeRoofShapeStructure(PairCalc.mSecLeft, PairCalc.mSecRight);
			sketchRoofSurface.RefreshRoofSurfaces(PairCalc.mTheRoofBuffer, PairCalc.mSecLeft, PairCalc.mSecRight, PairCalc.mSectionExchanged);
		}
		protected virtual void DrawAdjustPoint()
		{
		}
		void FillDrawControlls()
		{
			// A disabled sketch receives no user input, so it serves for display only.
			sketchDynamic.Enabled = false;
			sketchRoofSurface.SectionExchanged = PairCalc.mSectionExchanged;
		}

		protected virtual void ComputeData()
		{

		}
		protected virtual void ShowControls()
		{

		}

		#endregion
	}



}
