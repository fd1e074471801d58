/*
 * Builds 3D guide objects from points the user clicks in one 3D view and inserts each guide into
 * the document. TransferPoint accepts points only from the first 3D view clicked and passes each
 * one to an Add* handler chosen by the entry mode. Axis, two-point and edge modes fill P1/P2
 * directly. Plane modes first take a reference plane from the snap data, some then an edge
 * projected onto that plane, and then project the next clicks onto the plane. CommitGuide projects
 * the endpoints onto the reference plane when there is one and inserts a BGuide3D carrying a clone
 * of the guide properties. Afterwards the handler resets Count, the plane and the line for the
 * next guide. GuideToolData holds the distance edited in the dialog used by the parallel-distance
 * mode.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.HiddenLine;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore.Guides
{
	#region GuideTool3D ...

	/// <summary>
	/// Handlers read the inherited Count after base.TransferPoint has handled the click, and treat
	/// a value of 1 as the first point of a guide.
	/// </summary>
	public class GuideTool3D : ToolNPoints
	{
		#region Fields...

		/// <summary>
		/// Selects the Add* handler that TransferPoint calls and the prompt that SetStatusbarText
		/// shows; the EnterMode property can change it while the tool is active.
		/// </summary>
		private BGuide3D.EnterMode	enterMode;

		private readonly ViewMan3D			startViewMan;
		/// <summary>
		/// Null until a snapped face supplies a plane, and set back to null after each plane-based
		/// guide is committed. While it is set, CommitGuide projects both endpoints onto it.
		/// </summary>
		private Plane						referencePlane;

		/// <summary>
		/// Axis and two-point modes write into these instances with CopyValuesFrom, while edge and
		/// plane modes replace them with new vectors and later with null.
		/// </summary>
		private Vector3 point1 = new Vector3();
		private Vector3 point2 = new Vector3();

		/// <summary>
		/// The snapped edge projected onto referencePlane; only its direction and its foot points
		/// are used, by the parallel and orthogonal modes.
		/// </summary>
		private Line3						referenceLine;
		private readonly GuideProperties	properties;

		/// <summary>
		/// MtrxToWCSpace holds GetMatrix of the current plane and MtrxToPlaneSpace its inverse;
		/// both are default-constructed while there is no plane.
		/// </summary>
		private Matrix34 MtrxToPlaneSpace;
		private Matrix34 MtrxToWCSpace;

		/// <summary>
		/// Filled by FindReferencePlane: the triangles of the snapped face and the triangle edges
		/// that have no neighbour, which form the face outline.
		/// </summary>
		internal List<Line3>			snapHiddenWCLines	= new List<Line3>();
		internal Triangle3List			snapHiddenTriangles	= new Triangle3List();

		// Outline lines of the snapped face, drawn by the cursor.
		internal List<Line3> TriangleShapes { get { return snapHiddenWCLines; } }

		#endregion

		#region Construction ...

		/// <summary>
		/// Looks up the registered guide properties, starts with no reference plane or line, and
		/// creates the cursor last, once the tool state exists.
		/// </summary>
		public GuideTool3D( Document doc, BFoil foil, string undoText, BGuide3D.EnterMode enterMode )
			: base( doc, foil, undoText, null, ExclusiveMode.Exclusive, 3 )
		{
			// Properties of the Guide...
			properties = (GuideProperties)Application.BaseProps.FindBaseProperties(typeof(BGuide), 0);
			// Without registered properties the tool logs a warning and uses fresh defaults, so
			// CommitGuide still has properties to clone.
			if (properties == null)
			{
				Logging.Log(this, A.UA.L(22887), A.UA.L(22914), LoggingType.Warning);
				properties = new GuideProperties();
			}

			this.restrictToWorkingPlane = false;

			this.enterMode = enterMode;

			// The cast leaves startViewMan null when the start view manager is not a ViewMan3D.
			startViewMan = StartViewMap.ViewMan as ViewMan3D;
			CreateReferencePlane(null);
			referenceLine = null;

			EnsureVisibiliy(Application.ActiveView, typeof(BGuide3D));

			CreateCursor();
		}

		#endregion

		#region Methods ...

		/// <summary>
		/// planeBound is false only for the TwoPoints mode. The new guide receives the reference
		/// plane, which is null in the axis, two-point and edge modes.
		/// </summary>
		private void CommitGuide(bool planeBound)
		{
			// Changes P1 and P2 in place, so the guide, and any caller that reads them afterwards,
			// sees the projected coordinates.
			ClipCoordinates(referencePlane, P1, P2);

			UpdateAllViews(ViewUpdateReason.ClearCursor);

			BGuide3D guide = new BGuide3D(document, startViewMap as ViewMap3D, P1, P2, planeBound, referencePlane);
			if (properties != null)
				guide.Properties.Add(properties.Clone() as GuideProperties);
			document.Insert(guide, foil, undoText);
		}

		/// <summary>
		/// Clears the cursor drawing before the tool is popped with Abort, so no cursor is left on
		/// screen.
		/// </summary>
		public override void Menu_CancelClick(object sender, EventArgs e)
		{
			UpdateAllViews(ViewUpdateReason.ClearCursor);
			Tool tool = document.ToolStack.Pop(Result.Abort);
		}

		public virtual void CreateCursor()
		{
			cursor = new CursorGuide3D(this);
		}

		/// <summary>
		/// Translates by minus the plane point, then rotates by two angles taken from the normal.
		/// gg is the normal's azimuth minus 90°, and ga is its elevation minus 90°. For normal
		/// (1,0,0): r2 = 1, so ga = atan2(0,1) − π/2 = −π/2 and gg = −π/2. The rotations about Z
		/// and X are built from those cosines and sines, (0,−1) each. A last check turns the result
		/// by 180° about Z when the mapped normal still has a positive z.
		/// </summary>
		private Matrix34 GetMatrix(PlanePN plane)
		{
			Matrix34 result = Matrix34.Translation(-plane.Point.x, -plane.Point.y, -plane.Point.z);
			double r2 = Util.Sqrt(plane.Normal.x * plane.Normal.x + plane.Normal.y * plane.Normal.y);
			// Normals within 1e-8 of the Z axis have no usable azimuth. They get only the
			// translation, plus a 180° turn about X when z is negative; normal (0,0,−1) takes that
			// turn.
			if (r2 > 1e-8)
			{
				double ga = Util.Atan2(plane.Normal.z, r2) - Math.PI / 2.0;
				double gg = Util.Atan2(plane.Normal.y, plane.Normal.x) - Math.PI / 2.0;
				double sa = Util.Sin(ga);
				double ca = Util.Cos(ga);
				double sg = Util.Sin(gg);
				double cg = Util.Cos(gg);
				result *= Matrix34.RotationZ(cg, sg);
				result *= Matrix34.RotationX(ca, sa);
			}
			else
			{
				// Vertical...
				if ( plane.Normal.z < -1e-8 )
					result *= Matrix34.RotationX(-1.0, 0.0);
				return result;
			}
			if ( result.MultNormalNotNormalize(plane.Normal).z > 1e-8 )
				result *= Matrix34.RotationZ(-1.0, 0.0);
			return result;
		}

		/// <summary>
		/// Copies the given plane, so later changes to the snap plane do not reach it. Normal*D
		/// serves as the anchor point: normal (0,0,1) with D 5 gives (0,0,5).
		/// </summary>
		private void CreateReferencePlane(Plane plane)
		{
			if (plane == null)
			{
				referencePlane	= null;
				MtrxToPlaneSpace= new Matrix34();
				MtrxToWCSpace	= new Matrix34();
				return;
			}
			referencePlane = new Plane(plane);
			PlanePN pn = new PlanePN( referencePlane.Normal * referencePlane.D, referencePlane.Normal );

			MtrxToWCSpace = GetMatrix(pn);
			MtrxToPlaneSpace = Matrix34.Invert(MtrxToWCSpace);
		}

		/// <summary>
		/// Acts only while no plane is set and uses the first snap entry that carries a plane. An
		/// exception while collecting the face triangles is swallowed, so the plane stays set even
		/// if the outline could not be built.
		/// </summary>
		private void FindReferencePlane(Vector3 refPoint)
		{
			if (referencePlane == null)
			{
				// First we try to find a face, where a plane can be built from the given facet ... 
				if (lastSnapInfo != null && lastSnapInfo.Count > 0)
				{
					for (int i = 0; i < lastSnapInfo.Count; i++)
					{
						if( lastSnapInfo[i].SnapPlane != null )
						{
							CreateReferencePlane(lastSnapInfo[i].SnapPlane);
							
							try
							{
								snapHiddenTriangles = CursorGuide3D.GetSnapFaceTriangles(this, refPoint);

								snapHiddenWCLines = new List<Line3>();
								TriangleNeighbours.FindNeighbours( snapHiddenTriangles );
								// Outer edges...
								foreach (Triangle3 tri in snapHiddenTriangles)
								{
									// Flag indices 0, 1 and 2 stand for the edges p1–p2, p2–p3 and
									// p3–p1. An edge without a neighbouring triangle lies on the
									// face boundary.
									if( !TriangleNeighbours.TriangleGetFlag( tri, 0 ) )
										snapHiddenWCLines.Add(new Line3(tri.p1, tri.p2));
									if( !TriangleNeighbours.TriangleGetFlag( tri, 1 ) )
										snapHiddenWCLines.Add(new Line3(tri.p2, tri.p3));
									if( !TriangleNeighbours.TriangleGetFlag( tri, 2 ) )
										snapHiddenWCLines.Add(new Line3(tri.p3, tri.p1));
								}
							}
							catch {}

							break; // Found, work completed ...
						}
					}
				}

				// Every click that arrives while no plane exists resets Count, found or not. So
				// the click that picks the plane never counts as a guide point, and the handlers'
				// Count > 0 test fails on that click.
				Count = 0;
			}
		}

		/// <summary>
		/// Requires referencePlane to be set, because both edge endpoints are moved along its
		/// normal onto the plane. The method acts only while no line exists, and resets Count like
		/// FindReferencePlane.
		/// </summary>
		private void CreateReferenceRay(Vector3 refPoint)
		{
			if (referenceLine == null)
			{
				// First we try to find an edge...
				if (lastSnapInfo != null && lastSnapInfo.Count > 0)
				{
					for (int i = 0; i < lastSnapInfo.Count; i++)
					{
						if (lastSnapInfo[i].Type == SnapData.SnapType.Line)
						{
							// Snap lines whose endpoints are nearly equal are skipped, because
							// they give no direction.
							if( lastSnapInfo[i].SnapLineWC != null &&
								!lastSnapInfo[i].SnapLineWC.p1.NearEqual(lastSnapInfo[i].SnapLineWC.p2) )
							{
								Line3 line = new Line3(lastSnapInfo[i].SnapLineWC.p1, lastSnapInfo[i].SnapLineWC.p2);
								Ray r1 = new Ray(line.p1 - referencePlane.Normal * 0.00001, referencePlane.Normal);
								Ray r2 = new Ray(line.p2 - referencePlane.Normal * 0.00001, referencePlane.Normal);

								Vector3 rpps = referencePlane.Normal * referencePlane.D;

								Vector3 p1 = Vector3.IntersectionLinePlane(line.p1, line.p1 + referencePlane.Normal, rpps, referencePlane.Normal);
								Vector3 p2 = Vector3.IntersectionLinePlane(line.p2, line.p2 + referencePlane.Normal, rpps, referencePlane.Normal);

								// The loop stops at the first usable edge even if one projection
								// fails; referenceLine then stays null and the next click tries
								// again.
								if( p1 != null && p2 != null )
									referenceLine = new Line3(p1, p2);
								break;
							}
						}
					}
				}
				Count = 0;
			}
		}

		/// <summary>
		/// Returns null when no point can be found; every caller then ignores the click.
		/// </summary>
		private Vector3 GetPointOnReferencePlane( Vector3 refPoint )
		{
			Vector3 pos = null;
			if (lastSnapInfo != null && lastSnapInfo.Count > 0)
			{
				// With snap data the point is moved straight onto the plane by subtracting Normal
				// times its distance. For normal (0,0,1), point (2,3,4) and a distance of 4, this
				// yields (2,3,0).
				pos = new Vector3(refPoint);
				double dist = referencePlane.GetDistance(pos);
				pos -= referencePlane.Normal * dist;
			}

			if (pos == null)
			{
				// Project ponit to refernce plane...
				System.Drawing.Point dc = CurrentViewMap.WCtoDC(refPoint);
				Ray ray = (CurrentViewMap as ViewMapGeo).GetViewRay(dc);
				IntersectResult ir = ray.IntersectsPlane(referencePlane);
				if (ir.Hit)
					pos = ray.origin + ray.direction * (ir.Distance - 0.01);
			}

			return pos;
		}

		/// <summary>
		/// Builds an X-direction guide through the click. The point (5,2,3) gives (0,2,3) and
		/// (1,2,3). AddV and AddD do the same along Y and Z.
		/// </summary>
		private void AddH(Vector3 origin)
		{
			P1.CopyValuesFrom(origin);
			P1.x = 0;
			P2.CopyValuesFrom(origin);
			P2.x = 1;
			CommitGuide(true);
		}

		private void AddV(Vector3 origin)
		{
			P1.CopyValuesFrom(origin);
			P1.y = 0;
			P2.CopyValuesFrom(origin);
			P2.y = 1;
			CommitGuide(true);
		}

		private void AddD(Vector3 origin)
		{
			P1.CopyValuesFrom(origin);
			P1.z = 0;
			P2.CopyValuesFrom(origin);
			P2.z = 1;
			CommitGuide(true);
		}

		/// <summary>
		/// The first point (Count 1) seeds both endpoints. Any later count sets P2, commits an
		/// unbounded guide, and clears Points and Count for the next pair.
		/// </summary>
		private void Add2P(Vector3 origin)
		{
			if (Count == 1)
			{
				P1.CopyValuesFrom(origin);
				P2.CopyValuesFrom(origin);
			}
			else
			{
				P2.CopyValuesFrom(origin);
				CommitGuide(false);
				Points.Clear();
				Count = 0;
			}
		}

		/// <summary>
		/// Same sequence as Add2P, except that the guide is committed with planeBound true.
		/// </summary>
		private void Add2PE(Vector3 origin)
		{
			if (Count == 1)
			{
				P1.CopyValuesFrom(origin);
				P2.CopyValuesFrom(origin);
			}
			else
			{
				P2.CopyValuesFrom(origin);
				CommitGuide(true);
				Points.Clear();
				Count = 0;
			}
		}

		/// <summary>
		/// Uses the endpoints of the first snapped line as they are, replacing P1/P2. A click
		/// without a line snap does nothing.
		/// </summary>
		private void AddEdge(Vector3 origin)
		{
			if (lastSnapInfo != null && lastSnapInfo.Count > 0)
			{
				for (int i = 0; i < lastSnapInfo.Count; i++)
				{
					if (lastSnapInfo[i].Type == SnapData.SnapType.Line)
					{
						P1 = lastSnapInfo[i].SnapLineWC.p1;
						P2 = lastSnapInfo[i].SnapLineWC.p2;
						CommitGuide(true);
						P1 = null;
						P2 = null;
						Count = 0;
						return;
					}
				}
			}
		}

		/// <summary>
		/// Needs three clicks: the first picks the plane, the second picks the edge, and the third
		/// places the guide. Each of the first two returns or resets Count, so a guide is only
		/// placed on a later click.
		/// </summary>
		private void AddPEP(Vector3 origin)
		{
			// Base point...
			if (referencePlane == null)
			{
				// Create plane first...
				FindReferencePlane(origin);
				return;
			}

			// Edge...
			if (referenceLine == null)
			{
				CreateReferenceRay(origin);
				if (referenceLine == null)
					return;
			}

			// Add a guide...
			if (Count > 0)
			{
				Vector3 snapOn = GetPointOnReferencePlane(origin);
				if (snapOn == null)
					return;

				// Normalising makes the endpoints lie one unit on each side of the point. Edge
				// (0,0,0)–(4,0,0) and point (2,5,0) give P1 (3,5,0) and P2 (1,5,0).
				Vector3 refDir = referenceLine.p2 - referenceLine.p1;
				double refLen = refDir.Normalize();

				P1 = snapOn + refDir;
				P2 = snapOn - refDir;
				CommitGuide(true);

				P1 = null;
				P2 = null;
				Count = 0;
				CreateReferencePlane(null);
				referenceLine = null;
			}
		}

		/// <summary>
		/// Follows the same click sequence as AddPEP, but asks for the distance between the guide
		/// and the edge before committing.
		/// </summary>
		private void AddPEPD(Vector3 origin)
		{
			// Base point...
			if (referencePlane == null)
			{
				// Create plane first...
				FindReferencePlane(origin);
				return;
			}

			// Edge...
			if (referenceLine == null)
			{
				CreateReferenceRay(origin);
				if (referenceLine == null)
					return;
			}

			// Add a guide...
			if (Count > 0)
			{
				Vector3 snapOn = GetPointOnReferencePlane(origin);
				if (snapOn == null)
					return;

				Vector3 snapOnOtherLine = referenceLine.Project(snapOn);

				GuideToolData gtd = new GuideToolData();
				// The dialog opens with the current perpendicular distance. For an edge along the
				// X axis and the point (2,3,0), the foot is (2,0,0) and the distance is 3.
				gtd.ParallelDistance = snapOn.GetDistanceTo(snapOnOtherLine);

				if (gtd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
				{
					Vector3 vec1Dir = snapOn - snapOnOtherLine;
					double dir1Len = vec1Dir.Normalize();

					// Moves the point along the perpendicular to the distance entered. Entering 5
					// in the example above gives (2,5,0).
					snapOn = snapOnOtherLine + vec1Dir * gtd.ParallelDistance;

					Vector3 refDir = referenceLine.p2 - referenceLine.p1;
					double refLen = refDir.Normalize();

					P1 = snapOn + refDir;
					P2 = snapOn - refDir;
					CommitGuide(true);
				}

				// The plane and the line are reset whether the dialog was confirmed or cancelled.
				P1 = null;
				P2 = null;
				Count = 0;
				CreateReferencePlane(null);
				referenceLine = null;
			}
		}

		/// <summary>
		/// Each point is projected along the normal: a ray starts 10 normals behind it and runs 20
		/// normals forward. The points are overwritten only when both rays hit the plane; otherwise
		/// both stay unchanged.
		/// </summary>
		private static void ClipCoordinates(Plane plane, Vector3 refPoint1, Vector3 refPoint2 )
		{
			if (plane != null)
			{
				// Project both points onto the plane...
				Vector3 refNN = plane.Normal * 10.0;
				Ray g1 = new Ray( refPoint1 - refNN, refNN * 2.0 );
				Ray g2 = new Ray( refPoint2 - refNN, refNN * 2.0 );

				IntersectionResult rir1 = plane.Intersection(g1);
				IntersectionResult rir2 = plane.Intersection(g2);

				Vector3 rc1 = rir1.Intersection3;
				Vector3 rc2 = rir2.Intersection3;

				if (rc1 != null && rc2 != null)
				{
					refPoint1.CopyValuesFrom(rc1);
					refPoint2.CopyValuesFrom(rc2);
				}
			}
		}

		/// <summary>
		/// After the plane is picked, the first click on it stores P1 and the second commits the
		/// guide from P1 to P2.
		/// </summary>
		private void AddTP(Vector3 origin)
		{
			FindReferencePlane(origin);
			if (referencePlane == null)
				return;

			// Add a guide...
			if (Count > 0)
			{
				Vector3 snapOn = GetPointOnReferencePlane(origin);
				if (snapOn == null)
					return;

				if (Count == 1)
				{
					P1 = snapOn;
					return;
				}

				P2 = snapOn;
				CommitGuide(true);

				P1 = null;
				P2 = null;
				Count = 0;
				CreateReferencePlane(null);
			}
		}

		/// <summary>
		/// Places a guide from the clicked point to its foot on the edge, so the guide is
		/// perpendicular to the edge. A click on the edge itself commits nothing and keeps the
		/// plane and the line.
		/// </summary>
		private void AddPO(Vector3 origin)
		{
			// Base point...
			FindReferencePlane(origin);

			if (referencePlane == null)
				return;

			// Edge...
			CreateReferenceRay(origin);
			if (referenceLine == null)
				return;

			// Add a guide...
			if (Count > 0)
			{
				Vector3 snapOn = GetPointOnReferencePlane(origin);
				if (snapOn == null)
					return;

				Vector3 snapOnOtherLine = referenceLine.Project(snapOn);
				if (!snapOn.NearEqual(snapOnOtherLine))
				{
					P1 = snapOn;
					P2 = snapOnOtherLine;
					CommitGuide(true);

					P1 = null;
					P2 = null;
					Count = 0;
					CreateReferencePlane(null);
					referenceLine = null;
				}
			}
		}

		private void AddPVX(Vector3 origin)
		{
			FindReferencePlane(origin);
			if (referencePlane == null)
				return;

			// Add a guide...
			if (Count > 0)
			{
				Vector3 snapOn = GetPointOnReferencePlane(origin);
				if (snapOn == null)
					return;

				// The direction is the normal crossed with X, so the guide lies in the plane and
				// perpendicular to X. For normal (0,0,1) this is (0,1,0). The Y axis is used only
				// when that product has zero length.
				Vector3 dir = Vector3.CrossProduct(referencePlane.Normal, Vector3.unitX);
				if (dir.Normalize() < double.Epsilon)
				{
					dir = Vector3.CrossProduct(referencePlane.Normal, Vector3.unitY);
					if (dir.Normalize() < double.Epsilon)
						return;
				}

				P1 = snapOn;
				P2 = snapOn + dir;

				CommitGuide(true);

				P1 = null;
				P2 = null;
				Count = 0;
				CreateReferencePlane(null);
			}
		}

		private void AddPVZ(Vector3 origin)
		{
			FindReferencePlane(origin);
			if (referencePlane == null)
				return;

			// Add a guide...
			if (Count > 0)
			{
				Vector3 snapOn = GetPointOnReferencePlane(origin);
				if (snapOn == null)
					return;

				// Crossing with Z gives a direction without any z part. Normal (1,0,0) gives
				// (0,−1,0). For normal (0,0,1) the product is zero, so the X axis is used instead,
				// giving (0,1,0).
				Vector3 dir = Vector3.CrossProduct(referencePlane.Normal, Vector3.unitZ);
				if (dir.Normalize() < double.Epsilon)
				{
					dir = Vector3.CrossProduct(referencePlane.Normal, Vector3.unitX);
					if (dir.Normalize() < double.Epsilon)
						return;
				}

				P1 = snapOn;
				P2 = snapOn + dir;

				CommitGuide(true);

				P1 = null;
				P2 = null;
				Count = 0;
				CreateReferencePlane(null);
			}
		}

		#endregion

		#region Tool functions...

		/// <summary>
		/// Points from views that are not 3D views are ignored. The first 3D view used becomes the
		/// start view, and later points from any other view are ignored.
		/// </summary>
		protected override Result TransferPoint(Vector3 point)
		{
			if (!(CurrentViewMap is ViewMap3D))
				return Result.GoOn;

			if (startViewMap == null)
				startViewMap = CurrentViewMap as ViewMap3D;

			if (startViewMap == null || startViewMap != CurrentViewMap)
				return Result.GoOn;

			Result res = base.TransferPoint(point);

			switch (enterMode)
			{
				case BGuide3D.EnterMode.AxisX:
					AddH(point);
					break;
				case BGuide3D.EnterMode.AxisY:
					AddV(point);
					break;
				case BGuide3D.EnterMode.AxisZ:
					AddD(point);
					break;
				case BGuide3D.EnterMode.TwoPoints:
					Add2P(point);
					break;
				case BGuide3D.EnterMode.TwoPointsEndless:
					Add2PE(point);
					break;
				case BGuide3D.EnterMode.AutoEdge:
					AddEdge(point);
					break;
				case BGuide3D.EnterMode.ParallelEdgePlane:
					AddPEP(point);
					break;
				case BGuide3D.EnterMode.ParallelEdgePlaneDistance:
					AddPEPD(point);
					break;
				case BGuide3D.EnterMode.TwoPointsEndlessPlane:
					AddTP(point);
					break;
				case BGuide3D.EnterMode.OrthogonalPlane:
					AddPO(point);
					break;
				case BGuide3D.EnterMode.VerticalPlane:
					AddPVX(point);
					break;
				case BGuide3D.EnterMode.HorizontalPlane:
					AddPVZ(point);
					break;
			}

			// The handlers' outcome is not reported; the tool stays active until Escape or the
			// cancel menu item ends it.
			return Result.GoOn;
		}

		public override Result OnKeyDown(object sender, System.Windows.Forms.KeyEventArgs e, IViewMapGeo viewMap)
		{
			Result result = base.OnKeyDown(sender, e, viewMap);

			if (e.KeyCode == System.Windows.Forms.Keys.Escape)
			{
				// Escape ends the tool whatever the base handler returned.
				return Result.Done;
			}
            return result;
        }

        /// <summary>
        /// Picks the prompt from the entry mode and the current stage. Plane modes show the plane
        /// prompt until a plane exists, and the edge modes show the edge prompt until a line
        /// exists.
        /// </summary>
        public override void SetStatusbarText()
		{
			switch (enterMode)
			{
				case BGuide3D.EnterMode.AxisX:
				case BGuide3D.EnterMode.AxisY:
				case BGuide3D.EnterMode.AxisZ:
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23768));
					break;
				case BGuide3D.EnterMode.TwoPoints:
				case BGuide3D.EnterMode.TwoPointsEndless:
					if (Count == 1)
					{
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23803));
					}
					else
					{
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23842));
					}
					break;
				case BGuide3D.EnterMode.AutoEdge:
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23881));
					break;
				case BGuide3D.EnterMode.ParallelEdgePlane:
				case BGuide3D.EnterMode.ParallelEdgePlaneDistance:
					if (referencePlane == null)
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23916));
					else if (referenceLine == null)
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23881));
					else
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23768));
					break;
				case BGuide3D.EnterMode.TwoPointsEndlessPlane:
					if (referencePlane == null)
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23916));
					else if (Count == 1)
					{
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23803));
					}
					else
					{
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23842));
					}
					break;
				case BGuide3D.EnterMode.OrthogonalPlane:
				case BGuide3D.EnterMode.VerticalPlane:
				case BGuide3D.EnterMode.HorizontalPlane:
					if (referencePlane == null)
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23916));
					else
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(23768));
					break;
			}
		}


		#endregion

		#region Properties...

		/// <summary>
		/// The setters replace the vector instance, so later CopyValuesFrom calls write into
		/// whatever object was assigned last.
		/// </summary>
		public Vector3 P1 { get { return point1; } set { point1 = value; } }

		public Vector3 P2 { get { return point2; } set { point2 = value; } }

		public BGuide3D.EnterMode EnterMode
		{
			get { return enterMode; }
			set { enterMode = value; }
		}

		public ViewMan3D StartViewMan
		{
			get { return startViewMan; }
		}

		public Plane ReferencePlane
		{
			get { return referencePlane; }
		}

		public Matrix34 ReferencePlaneMatrix
		{
			get { return MtrxToPlaneSpace; }
		}

		public Matrix34 ReferencePlaneMatrixInvers
		{
			get { return MtrxToWCSpace; }
		}

		public Line3 ReferenceLine
		{
			get { return referenceLine; }
		}

		#endregion
	}

	#endregion

	#region GuideToolData...

	/// <summary>
	/// Dialog data for the parallel-distance mode. The same key is used for serialization and for
	/// the stored defaults, and the distance starts at 1.0.
	/// </summary>
	[Serializable]
	public class GuideToolData : CyDialogData, Brivelin.CyGUI.Base.ICyDialogDefaultsProvider
	{
		#region Fields...

		private double		parallelDistance	= 1.0;

		#endregion

		#region Construction ...

		public GuideToolData()
		{
		}

		public GuideToolData(GuideToolData source)
			: base(source)
		{
			CopyValuesFrom(source);
		}

		public GuideToolData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			parallelDistance = (double)info.GetValue(A.UA.L(24071), typeof(double));
		}

		#endregion

		#region Public properties ...

		// Parallel distance ...
		public double ParallelDistance
		{
			get { return parallelDistance; }
			set { parallelDistance = value; }
		}

		#endregion

		#region ICyDialogData Members

		public override Type DialogType
		{
			get { return typeof(GuideDistanceDialog); }
		}

		public override string DialogTitle
		{
			get { return ResourceHelper.GetString(A.UA.L(23953)); }
		}

		#endregion

		#region public Methods...

		/// <summary>
		/// A null destination or a destination that is not a GuideToolData throws; copying onto
		/// itself does nothing.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException(A.UA.L(7558));

			if (destination == this)
				return;

			GuideToolData dest = destination as GuideToolData;
			if (dest == null)
				throw new BaseInvalidOperationException(A.UA.L(23994));

			dest.parallelDistance = parallelDistance;
		}

		#endregion

		#region GuideToolData specifics ...

		/// <summary>
		/// Loads the distance from the configuration category and falls back to 1.0 when the option
		/// or its value is missing. Returns false, again with 1.0, only when there is no category.
		/// </summary>
		public bool ReadDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
		{
			Brivelin.PrilaZo.Configuration.CyConfigCategory configCategory = eventArgs.ConfigCategory;
			if (configCategory != null)
			{
				Brivelin.PrilaZo.Configuration.CyConfigOption option = configCategory.Options[A.UA.L(24071)];
				if (option != null && option.Value != null)
					parallelDistance = (double)option.Value;
				else
					parallelDistance = 1.0d;

				return true;
			}

			//All settings to initial
			parallelDistance = 1.0d;

			return false;
		}

		/// <summary>
		/// Stores the distance and returns whatever PersistChanges reports. Returns false when
		/// there is no category.
		/// </summary>
		public bool WriteDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
		{
			Brivelin.PrilaZo.Configuration.CyConfigCategory configCategory = eventArgs.ConfigCategory;
			if (configCategory != null)
			{
				Brivelin.PrilaZo.Configuration.CyConfigOption option = configCategory.Options[A.UA.L(24071), true];
				if (option != null)
					option.Value = parallelDistance;

				return configCategory.Configuration.PersistChanges();
			}

			return false;
		}

		#endregion

		#region ISerializable Members

		//for ISerializable
		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue(A.UA.L(24071), parallelDistance);
		}

		public override object Clone()
		{
			return new GuideToolData(this);
		}


		#endregion
	}

	#endregion
}
