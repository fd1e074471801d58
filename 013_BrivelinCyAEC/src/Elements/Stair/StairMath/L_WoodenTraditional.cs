/*
 * Builds the solids of a wooden staircase with landings by walking the walking line's linked
 * elements twice. The first pass adds the solids of each flight, taken from the StaircaseBase in
 * an A.LinearStairCurve element's mTag. The second turns each A.ArcStairCurve element's
 * LandingElement into a slab one step thick, and landing handrails are appended last. The
 * constructor fixes the stair type to WoodenStaircase.
 */
using System;
using System.Collections.Generic;

using Brivelin.CyAEC.Basics;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.CySolid;
using Brivelin.CySolid.Collections;


using Brivelin.PrilaZo;
namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
	public class L_WoodenTraditional : LandingStaircaseBase
	{
		public override SolidCollList CreateSolids()
		{
			try
			{
				SolidCollList solids = base.CreateSolids();
				SolidCollList solidList = new SolidCollList();
				CurveBaseEleCollection elements = this.CurveWalkingLine.Elements;
				// Traversal follows the mNextElement chain from elements[0], not the collection's
				// indices.
				for (CurveBaseEle curveBaseEle = elements[0]; curveBaseEle != null; curveBaseEle = curveBaseEle.mNextElement)
				{
					if (curveBaseEle is A.LinearStairCurve)
					{
					    A.LinearStairCurve flightCurveEle = curveBaseEle as A.LinearStairCurve;
					    StaircaseBase staircaseBase = flightCurveEle.mTag as StaircaseBase;
					    if (staircaseBase is LShapeStairKneeCurve)
					    {
					        (staircaseBase as LShapeStairKneeCurve).IsLeft();
					    }
					    SolidCollList flightSolids = staircaseBase.CreateSolids();
					    if (flightSolids != null)
					    {
					        solidList.AddRange(flightSolids);
					    }
					}
				}
				for (CurveBaseEle curveBaseEle = elements[0]; curveBaseEle != null; curveBaseEle = curveBaseEle.mNextElement)
				{
					A.ArcStairCurve landingCurveEle = curveBaseEle as A.ArcStairCurve;
					if (landingCurveEle != null)
					{
						LandingElement landingElement = landingCurveEle.Tag as LandingElement;
						Poly2 poly = landingElement.GetPoly2(this);
						if (poly != null)
						{
							// The outline sits one step thickness below the landing level and is
							// swept up by that thickness, so the slab's top is at mLevelZ: level
							// 300 with thickness 4 gives a slab from 296 to 300.
							Poly3 poly3D = new Poly3(poly, landingElement.mLevelZ - this.mProps.StepThickness);
							poly3D.Revert();
							Vector3 sweepVector = new Vector3(0.0, 0.0, this.mProps.StepThickness);
							Vector3 texturePoint = new Vector3(poly.Points[0]);
							Vector3 texturePoint2 = new Vector3(poly.Points[poly.Points.Count - 1]);
							Solid solid = new Solid();
							poly3D.Closed = true;
							solid.Sweep(poly3D, sweepVector, this.mProps.mMatStepsID, this.mProps.mMatStepsID, this.mProps.mMatStepsID);
							// Texture runs along the line from the outline's first point to its
							// last.
							Matrix34 matrix = Matrix34.FromTwoPointsInvers(texturePoint, texturePoint2);
							solid.TextureMatrixInverted = matrix;
							solidList.Add(solid);
						}
					}
				}
				solidList.AddRange(this.CreateLandingHandrails(true));
				return solidList;
			}
			catch (Exception ex)
			{
                // A failure in any flight, landing or handrail discards everything, giving null
                // rather than a partial list.
                Logging.Log(this, ex.ToString(), LoggingType.Error);
				return null;
			}
		}

		public L_WoodenTraditional(BaseStairProperties props) : base (props, eStairType.WoodenStaircase)
		{}
	}
}
