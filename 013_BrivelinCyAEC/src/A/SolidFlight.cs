/*
 * Builds the solid geometry of one stair flight: a flight panel from FlightPanel, a swept slab for
 * each step, and rails, staves and newels for each side whose handrail is enabled. CreateSolids is
 * the entry point. It builds the panel, lowers it by the step thickness, appends the output of
 * CreateStepSolids, then lifts every solid by LevelStart so all parts share one base. The panel is
 * also kept in mFlightPanel, and CutHoles later applies Difference to it, so a successful
 * CreateSolids must come first. CalculateSlopeOffset is a standalone static helper.
 */
using System;
using System.Collections.Generic;

using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid.Collections;
using Brivelin.CyMath.Collections;
using Brivelin.CyAEC.Elements.Stair.StairMath;
using Brivelin.CyAEC.Elements.Stair;
using Brivelin.MeltaBex;
using Brivelin.PrilaZo;


namespace A
{
	class SolidFlight : Brivelin.CyAEC.Elements.Stair.StairMath.StaircaseBase
	{
		#region Public Constructors

		public SolidFlight(Brivelin.CyAEC.Elements.Stair.BaseStairProperties properties) : base(properties)
		{
			// Every instance gets curve end kind M before any solids are built.
			this.mCurveEndKind = A.CurveEndKind.M;
		}

		#endregion


		#region Private Methods

		/// <summary>
		/// Returns the step slabs, then the left rail parts, then the right rail parts. When
		/// StepThickness is zero or less, no slabs are made, but rails still are.
		/// </summary>
		private Brivelin.CySolid.Collections.SolidCollList CreateStepSolids()
		{
			Brivelin.CySolid.Collections.SolidCollList solidCollList = new Brivelin.CySolid.Collections.SolidCollList();
			if (this.mProps.StepThickness > 0.0)
			{
				Brivelin.CyMath.Collections.Poly3List poly3List = new Brivelin.CyMath.Collections.Poly3List();
				Brivelin.CyMath.Vector2 vector = new Brivelin.CyMath.Vector2();
				foreach (Brivelin.CyAEC.Elements.Stair.StairMath.StairStepBase stairStepBase in base.GetSteps(new Brivelin.CyAEC.Elements.Stair.StairMath.StairStepBase(null, 0)))
				{
					double shoulderSize = this.mProps.StepShoulder * -1.0;
					Brivelin.CyMath.Geo2D.Poly2 poly = stairStepBase.GetPoly2(shoulderSize);
					// Steps whose outline is null or has fewer than three points get no slab.
					if (poly != null)
					{
						if (poly.Points.Count > 2)
						{
							Brivelin.CyMath.Vector2 vector2 = new Brivelin.CyMath.Vector2(poly.Points[0].x, poly.Points[0].y);
							// The profile sits at the slab's bottom face, ZLevel minus
							// StepThickness, so sweeping it up by StepThickness puts the slab top
							// at ZLevel.
							Brivelin.CyMath.Geo3D.Poly3 poly2 = new Brivelin.CyMath.Geo3D.Poly3(poly, stairStepBase.ZLevel - this.mProps.StepThickness);
							// Outlines with negative signed area are reversed so that every
							// profile is swept with one winding.
							if (poly.SignedArea < 0.0)
							{
								poly2.Revert();
							}
							int index = poly3List.Add(poly2);
						}
					}
				}
				Brivelin.CyMath.Vector3 vector3 = new Brivelin.CyMath.Vector3(0.0, 0.0, this.mProps.StepThickness);
				foreach (Brivelin.CyMath.Geo3D.Poly3 poly3 in poly3List)
				{
					Brivelin.CyMath.Vector3 vector4 = new Brivelin.CyMath.Vector3(poly3.Points[0]);
					Brivelin.CyMath.Vector3 vector5 = new Brivelin.CyMath.Vector3(poly3.Points[poly3.Points.Count - 1]);
					Brivelin.CySolid.Solid solid = new Brivelin.CySolid.Solid();
					poly3.Closed = true;
					// Each profile is closed and swept along +Z, with the covering material in all
					// three material slots.
					solid.Sweep(poly3, vector3, this.mProps.mMatCoveringID, this.mProps.mMatCoveringID, this.mProps.mMatCoveringID);
					// The texture frame comes from the profile's first and last points, read
					// before the sweep.
					solid.TextureMatrixInverted = Brivelin.CyMath.Matrix34.FromTwoPointsInvers(vector4, vector5);
					int index = solidCollList.Add(solid);
				}
			}
			if (this.mProps.HandrailLeft.CreateHandrail)
			{
				// These writes change the shared handrail properties, so they persist after this
				// call. Because Foodrail is set here, the foot rail below is built whenever
				// CreateHandrail is set.
				this.mProps.HandrailLeft.Foodrail = true;
				this.mProps.HandrailLeft.WoodenHandrail = false;
				if (this.mProps.HandrailLeft.Handrail)
				{
					solidCollList.AddRange(this.BuildRail(this.mProps.HandrailLeft, true, this.mProps.HandrailLeft.HandrailHeight));
				}
				if (this.mProps.HandrailLeft.Foodrail)
				{
					solidCollList.AddRange(this.BuildRail(this.mProps.HandrailLeft, false, this.mProps.HandrailLeft.FoodrailHeight));
				}
				// Staves and newels are appended only when their builders return any.
				Brivelin.CySolid.Collections.SolidCollList solidCollList2 = this.BuildStaves(this.mProps.HandrailLeft);
				if (solidCollList2.Count > 0)
				{
					solidCollList.AddRange(solidCollList2);
				}
				Brivelin.CySolid.Collections.SolidCollList solidCollList3 = this.BuildNewels(this.mProps.HandrailLeft);
				if (solidCollList3.Count > 0)
				{
					solidCollList.AddRange(solidCollList3);
				}
			}
			// The right side repeats the left-side steps with HandrailRight.
			if (this.mProps.HandrailRight.CreateHandrail)
			{
				this.mProps.HandrailRight.Foodrail = true;
				this.mProps.HandrailRight.WoodenHandrail = false;
				if (this.mProps.HandrailRight.Handrail)
				{
					solidCollList.AddRange(this.BuildRail(this.mProps.HandrailRight, true, this.mProps.HandrailRight.HandrailHeight));
				}
				if (this.mProps.HandrailRight.Foodrail)
				{
					solidCollList.AddRange(this.BuildRail(this.mProps.HandrailRight, false, this.mProps.HandrailRight.FoodrailHeight));
				}
				Brivelin.CySolid.Collections.SolidCollList solidCollList4 = this.BuildStaves(this.mProps.HandrailRight);
				if (solidCollList4.Count > 0)
				{
					solidCollList.AddRange(solidCollList4);
				}
				Brivelin.CySolid.Collections.SolidCollList solidCollList5 = this.BuildNewels(this.mProps.HandrailRight);
				if (solidCollList5.Count > 0)
				{
					solidCollList.AddRange(solidCollList5);
				}
			}
			return solidCollList;
		}

		#endregion


		#region Public Methods

		public override Brivelin.CySolid.Collections.SolidCollList CreateSolids()
		{
			try
			{
				// Material IDs are refreshed only for flights that are not landing flights.
				if (!this.mIsLandingFlight)
				{
					this.mProps.GetMaterialsIDs();
				}
				Brivelin.CySolid.Collections.SolidCollList solidCollList = new Brivelin.CySolid.Collections.SolidCollList();
				// Without both border curves and their Stairs, the method returns null, the same
				// result as on an exception.
				if (base.CurveBorderLeft != null && base.CurveBorderRight != null && base.CurveBorderLeft.Stairs != null && base.CurveBorderRight.Stairs != null)
				{
					FlightPanel ir = new FlightPanel(this);
					Brivelin.CyAEC.Elements.ConnectorList connectorList = null;
					Brivelin.CySolid.Solid solid = new Brivelin.CySolid.Solid();
					solid = ir.Build(this.mProps.mMatFlightpanelID, out connectorList);
					// The panel is lowered before the step slabs are added. The loop below then
					// shifts the panel, steps and rails together by LevelStart.
					Brivelin.CyMath.Vector3 vector = new Brivelin.CyMath.Vector3(0.0, 0.0, -this.mProps.StepThickness);
					solid.Translate(vector);
					// Stored for CutHoles.
					this.mFlightPanel = solid;
					int index = solidCollList.Add(solid);
					solidCollList.AddRange(this.CreateStepSolids());
					double levelStart = this.mProps.LevelStart;
					foreach (Brivelin.CySolid.Solid solid2 in solidCollList)
					{
						solid2.Translate(0.0, 0.0, levelStart);
					}
					return solidCollList;
				}
				return null;
			}
			catch (Exception e)
			{
				// Any exception is logged with its message and stack trace, and the caller receives
				// null, as for missing borders.
				Logging.Log(this, e.ToString(), LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Thickness divided by the cosine gives the slab's vertical depth. The rise plus that
		/// depth minus the thickness is then turned into run through the slope rise/run. For rise
		/// 3, run 4 and thickness 0.2: the cosine is 0.8, the depth is 0.25, and 3.05 divided by
		/// 0.75 gives about 4.067. Returns 0 when useRise is false, when run or rise is under
		/// 0.0001, or when the adjusted rise is under 0.001.
		/// </summary>
		public static double CalculateSlopeOffset(bool useRise, double rise, double run, double thickness)
		{
			double num = Math.Sqrt(run * run + rise * rise);
			if (num < 0.0001)
			{
				return 0.0;
			}
			if (run < 0.0001 || rise < 0.0001)
			{
				return 0.0;
			}
			double num2 = run / num;
			double num3 = rise / num;
			double num4 = rise / run;
			double num5 = 0.0;
			if (useRise)
			{
				double num6 = thickness / num2;
				double num7 = rise + num6 - thickness;
				if (num7 < 0.001)
				{
					return 0.0;
				}
				num5 = num7 / num4;
			}
			return num5;
		}

		#endregion


		#region Protected Methods

		/// <summary>
		/// Applies Difference with each non-null solid to the stored panel. The panel already
		/// carries the LevelStart shift, so cutters act in those coordinates.
		/// </summary>
		internal override void CutHoles(Brivelin.CySolid.Solid first, Brivelin.CySolid.Solid second)
		{
			if (first != null)
			{
				this.mFlightPanel.Difference(first);
			}
			if (second != null)
			{
				this.mFlightPanel.Difference(second);
			}
		}
		#endregion


		#region Public Fields


		public const double Tolerance = 1E-06;

		/// <summary>
		/// Equals Tolerance squared.
		/// </summary>
		public const double ToleranceSquared = 1E-12;

		/// <summary>
		/// Same value as the 0.0001 thresholds written as literals in CalculateSlopeOffset.
		/// </summary>
		public const double CoarseTolerance = 0.0001;

		public Brivelin.CySolid.Solid mFlightPanel;
		#endregion
	}
}
