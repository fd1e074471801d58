/*
 * Collects clicked points for an arc and, once enough have arrived, builds a BaseArc and inserts
 * it into the document. TransferPoint hands each point to the base tool. When Count reaches
 * NumberOfPoints, it calls FinishArc and then resets Points and Count so the next arc starts
 * fresh. FinishArc needs the 2D view manager of the view where drawing began. That manager
 * supplies the arc normal and view coordinates, and decides whether the arc goes only into that
 * view or into the foil. The fill properties found in the constructor serve every arc this tool
 * makes.
 */
namespace Brivelin.PlugIns.Graphics2D {
	using System;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Cursors;
	using Brivelin.CyCore.Tools;
	using Brivelin.CyCore.Graphics2D;
	using Brivelin.CyCore.Collections;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.CyMath.Collections;
	using Brivelin.PlugIns.Graphics2D;

	public class ArcTool : CyCore.Tools.ToolArc {
		
		readonly CyCore.Graphics2D.Filled2DProperties arcProps;

		public ArcTool(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode, int nPoints, ArcType arcType) : base(doc, foil, undoText, cursor, exclusiveMode, nPoints, arcType, true) {

			this.restrictToWorkingPlane = false;

			// Uses the stored BaseArc fill properties at index 0 when they are Filled2DProperties,
			// otherwise creates arc-type ones; no Clone is made, so Props hands out the looked-up
			// object itself.
			this.arcProps = Application.BaseProps.FindBaseProperties(typeof(BaseArc), 0) as CyCore.Graphics2D.Filled2DProperties;
			if (arcProps == null) {
				arcProps = new CyCore.Graphics2D.Filled2DProperties(typeof(CyCore.Graphics2D.BaseArc), 0, CyCore.Graphics2D.Filled2DType.Arc);
			}

			if (cursor == null) {
				CreateDefaultCursor();
			}
		}

		void FinishArc() {

			this.UpdateAllViews(ViewUpdateReason.ClearCursor);

			ViewMan2D vm2 = startViewMap.ViewMan as ViewMan2D;
			// Without a 2D view manager no arc is inserted, yet TransferPoint still clears the
			// collected points.
			if (vm2 == null) {
				return;
			}

			Vector3 normal = vm2.Transform.ZAxis;

			bool viewSpecific = vm2.PrefersViewSpecific;

			switch (this.Type) {

				case ArcType.ThreePointsDiameter: {
					// Example: P0 (0,0) and P1 (4,0) give center (2,0) and distance 2, passed as
					// both radii, with P1 and P2 as the point arguments.
					Vector3 center = this.Points[0].MidPoint(this.Points[1]);
					double diameter = center.GetDistanceTo(Points[1]);
					Arc3 arc = new Arc3(center, diameter, diameter, Points[1], Points[2], normal);

					BaseArc newArc = new CyCore.Graphics2D.BaseArc(this.document, viewSpecific, arc, arcProps);

					if (newArc.IsViewSpecific) {
						document.InsertExclusively(newArc, startViewMap, this.undoText);
					} else {
						document.Insert(newArc, foil, this.undoText);
					}
				}
				break;

				case ArcType.ThreePointsRadius: {
					// the first point is the center, the second one defines the radius
					double radius = this.Points[0].GetDistanceTo(this.Points[1]);
					// Example: P0 (0,0) and P1 (3,4) give radius 5; P1 and P2 are the point
					// arguments.
					Arc3 arc = new Arc3(this.Points[0], radius, radius, Points[1], Points[2], normal);

					BaseArc newArc = new CyCore.Graphics2D.BaseArc(this.document, viewSpecific, arc, arcProps);

					if (newArc.IsViewSpecific) {
						document.InsertExclusively(newArc, startViewMap, this.undoText);
					} else {
						document.Insert(newArc, foil, this.undoText);
					}
				}
				break;

				case ArcType.ThreePoints: {
					// The points are taken into view-manager 2D coordinates; p3 only feeds the
					// side test and is never passed to Arc3.
					Vector2 p1 = new Vector2(vm2.WCtoViewManC(this.Points[0]));
					Vector2 p2 = new Vector2(vm2.WCtoViewManC(this.Points[1]));
					Vector2 p3 = new Vector2(vm2.WCtoViewManC(this.Points[2]));
					bool leftSide = p3.OnLeftSide(p1, p2);

					// compute the center of the circle through the 3 points
					Vector2 center = CyCore.Tools.ToolCircle.GetCenterFromThreePoints(p1, p2, p3);
					// A null center inserts nothing. The radii are measured in view-manager
					// coordinates, and only the points are mapped back to world coordinates.
					if (center != null) {
						double radius1 = center.GetDistanceTo(p1);
						double radius2 = center.GetDistanceTo(p2);

						Vector3 wPoint = vm2.ViewManCtoWC(new Vector3(center));
						Vector3 wStart = vm2.ViewManCtoWC(new Vector3(p1));
						Vector3 wEnd = vm2.ViewManCtoWC(new Vector3(p2));

						// The order of the two point arguments depends on which side of p1→p2 the
						// third point lies.
						Arc3 arc = leftSide
							? new Arc3(wPoint, radius1, radius2, wEnd, wStart, normal)
							: new Arc3(wPoint, radius1, radius2, wStart, wEnd, normal);

						BaseArc newArc = new CyCore.Graphics2D.BaseArc(this.document, viewSpecific, arc, arcProps);

						if (newArc.IsViewSpecific) {
							document.InsertExclusively(newArc, startViewMap, this.undoText);
						} else {
							document.Insert(newArc, foil, this.undoText);
						}
					}
				}
				break;
			}
		}

		protected override Tool.Result TransferPoint(Vector3 point) {

			base.TransferPoint(point);

			// After the last required point the arc is built and the point list reset, so the tool
			// accepts a new arc at once; GoOn is returned whatever the base reported.
			if (this.Count >= this.NumberOfPoints) {

				FinishArc();
				this.Points.Clear();
				this.Count = 0;
			}

			return Tool.Result.GoOn;
		}

		// IPropertiable
		public override BasePropertiesCollList Properties {
			get {
				// A new list holding only arcProps is built on each get.
				BasePropertiesCollList colProps = new BasePropertiesCollList();
				colProps.Add(arcProps);
				return colProps;
			}
		}

		public CyCore.Graphics2D.Filled2DProperties Props { get { return arcProps; } }
	}
}
