/*
 * Collects points for a circle and, once enough have arrived, builds a BaseCircle and inserts it
 * into the document. The circle goes either only into the starting view or into the foil.
 * TransferPoint feeds each point to the base tool; when Count reaches NumberOfPoints, it calls
 * FinishCircle and resets Points and Count for the next circle. FinishCircle takes the normal and
 * the view-specific choice from the starting view's 2D view manager. When there is none, it falls
 * back to an identity matrix and foil insertion. The fill properties found in the constructor
 * serve every circle and are exposed through Properties and Props.
 */
namespace Brivelin.PlugIns.Graphics2D {

	using System;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Cursors;
	using Brivelin.CyCore.Graphics2D;
	using Brivelin.CyCore.Tools;
	using Brivelin.CyCore.Collections;

	//////////////////////////////////////////////////////////////////////
	// 
	//  Class CreateCircle2D
	//
	//////////////////////////////////////////////////////////////////////

	public class CircleTool : CyCore.Tools.ToolCircle {
		#region DataMembers

		private CyCore.Graphics2D.Filled2DProperties circleProps;

		#endregion

		#region CreateCircle2D methods

		public CircleTool(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode, int nPoints, CircleType circleType, bool bDiameter)
			: base(doc, foil, undoText, cursor, exclusiveMode, nPoints, circleType, bDiameter) {

			this.restrictToWorkingPlane = false;
			
			// Uses the stored BaseCircle fill properties at index 0 when they are
			// Filled2DProperties, otherwise creates circle-type ones; no Clone is made, so Props
			// returns the looked-up object.
			this.circleProps = Application.BaseProps.FindBaseProperties(typeof(BaseCircle), 0) as CyCore.Graphics2D.Filled2DProperties;
			if (circleProps == null) {
				circleProps = new CyCore.Graphics2D.Filled2DProperties(typeof(CyCore.Graphics2D.BaseCircle), 0, CyCore.Graphics2D.Filled2DType.Circle);
			}

			if (cursor == null) {
				base.CreateDefaultCursor();  //default mouse pointer cursor
			}
		}

		// helper function FinishCircle
		#region FinishCircle
		//////////////////////////////////////////////////////////////////////

		void FinishCircle() {

			this.UpdateAllViews(ViewUpdateReason.ClearCursor);

			// Defaults for a start view without a 2D view manager: the identity matrix's Z axis
			// becomes the circle normal, and insertion goes to the foil.
			Matrix4 wpMatrix = new Matrix4();
			wpMatrix.InitIdentity();
			bool viewSpecific = false;

			ViewMan2D vm2 = startViewMap.ViewMan as ViewMan2D;
			if (vm2 != null) {
				wpMatrix = vm2.Transform;
				viewSpecific = vm2.PrefersViewSpecific;
			}
			switch (this.Type) {

				case CircleType.TwoPointsDiameter: 
					{
						// the first point is the center, the radius is the distance between start & end
						double radius = this.Points[0].GetDistanceTo(this.Points[1]);

						// Example: P0 (1,1,0) and P1 (4,5,0) give radius 5 around P0.
						Circle3 circle = new Circle3(this.Points[0], radius, wpMatrix.ZAxis);

						BaseCircle newObj = new BaseCircle(document, viewSpecific, circle, circleProps);

						if (newObj.IsViewSpecific) {
							document.InsertExclusively(newObj, startViewMap, this.undoText);
						} else {
							document.Insert(newObj, foil, this.undoText);
						}
					}
					break;

				case CircleType.TwoPointsRadius:
					{
						// compute circle radius first (distance between center/middle point and radius point(s)
						Vector3 center = this.Points[0].MidPoint(this.Points[1]);
						// Example: P0 (0,0,0) and P1 (6,8,0) give center (3,4,0) and radius 5,
						// half the distance between the points.
						double radius = center.GetDistanceTo(Points[1]);

						Circle3 circle = new Circle3(center, radius, wpMatrix.ZAxis);

						BaseCircle newObj = new BaseCircle(document, viewSpecific, circle, circleProps);

						if (newObj.IsViewSpecific) {
							document.InsertExclusively(newObj, startViewMap, this.undoText);
						} else {
							document.Insert(newObj, foil, this.undoText);
						}
					}
					break;
					
				case CircleType.ThreePoints: 
					{
						// The circumcenter and radius are found in view-manager 2D coordinates;
						// only the center is mapped back to world coordinates.
						Vector2 vStart = new Vector2 (vm2.WCtoViewManC(this.Points[0]));
						Vector2 vSecond = new Vector2 (vm2.WCtoViewManC(this.Points[1]));
						Vector2 vEnd = new Vector2(vm2.WCtoViewManC(this.Points[2]));

						// compute the center/radius of the circle through the 3 points
						Vector2 center = CyCore.Tools.ToolCircle.GetCenterFromThreePoints(vStart, vSecond, vEnd);
						// With a null center no circle is inserted, though TransferPoint still
						// clears the points afterwards.
						if(center != null) { 
							double radius = center.GetDistanceTo(vStart);

							Circle3 circle = new Circle3(vm2.ViewManCtoWC(new Vector3(center)), radius, wpMatrix.ZAxis);

							BaseCircle newObj = new BaseCircle(document, viewSpecific, circle, circleProps);

							if (newObj.IsViewSpecific) {
								document.InsertExclusively(newObj, startViewMap, this.undoText);
							} else {
								document.Insert(newObj, foil, this.undoText);
							}
						}
					}
					break;

			}

		}
		//////////////////////////////////////////////////////////////////////

		#endregion

		#endregion CreateCircle2D methods

		protected override CyCore.Tools.Tool.Result TransferPoint(CyMath.Vector3 point) {
			CyCore.Tools.Tool.Result r = base.TransferPoint(point);

			// After the last required point the circle is built and the point list reset, so the
			// tool keeps drawing new circles; GoOn is returned whatever the base reported.
			if (this.Count >= this.NumberOfPoints) {
				//call helper function
				FinishCircle();
				this.Points.Clear();
				this.Count = 0;
			}
			return CyCore.Tools.Tool.Result.GoOn;
		}

		// IPropertiable
		//////////////////////////////////////////////////////////////////////
	
		public override BasePropertiesCollList Properties {
			get {
				// A new list holding only circleProps is built on each get.
				BasePropertiesCollList colProps = new BasePropertiesCollList();
				int pos1 = colProps.Add(circleProps);
				return colProps;
			}
		}

		public Brivelin.CyCore.Graphics2D.Filled2DProperties Props { get { return circleProps; } }
	}
	//////////////////////////////////////////////////////////////////////
}
