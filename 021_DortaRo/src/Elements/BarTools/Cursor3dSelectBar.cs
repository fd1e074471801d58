/*
 * Shows, as a selection cursor, whatever CAD objects a tool places in the shared theObjects list:
 * bars, target and corner bars, triangle planes, lines, rays and node points. The objects are kept
 * as plain objects and sorted by type tests at draw time, and the flags decide which groups are
 * drawn. Draw builds outline polylines through the base cursor's Lines3D helpers, while Draw3D
 * clears five child geometry nodes and the visuObject line list each frame and refills them before
 * adding visuObject to the 3D view. Box-shaped items are all made by placing the unit box's faces
 * with the matrix from GetBoxParameter.
 */
using System;
using System.Drawing;
using System.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.HiddenLine;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CySolid;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using DortaRo.Elements.BarElements;
using DortaRo.Common.Tools;
using DortaRo.Common;



namespace DortaRo.Elements.BarTools
{
    /// <summary>
    /// A cursor whose drawing is driven entirely by the contents of theObjects and the current flag
    /// set; both are public, so the owning tool fills and clears them between redraws.
    /// </summary>
    public class Cursor3dSelectBar : Cursor
	{
        /// <summary>
        /// Only the box pass is on by default; the other groups appear only after cursorFlags is
        /// set.
        /// </summary>
        private Cursor3dSelectBarFlags flags = Cursor3dSelectBarFlags.boxed;

		/// <summary>
		/// Template solid cloned on every draw; the scale and shift math in the drawing methods
		/// assumes it is the 1×1×1 box built in the constructor.
		/// </summary>
		private Solid unitBox = new Solid();

		/// <summary>
		/// Arrow shapes in unit space, built once by MakeUnitBox and later scaled onto the start or
		/// end of a bar.
		/// </summary>
		private Triangle3List arrowStartTris = null;
		private Triangle3List arrowEndTris = null;

		/// <summary>
		/// Child nodes of visuObject, one per colour group, all rebuilt from scratch in each
		/// Draw3D.
		/// </summary>
		private IGeometryNode barBoxNode = null;
		private IGeometryNode planeNode = null;
		private IGeometryNode surfaceNode = null;
		private IGeometryNode targetBoxNode = null;
		private IGeometryNode cornerBoxNode = null;



		/// <summary>
		/// Mixed list of drawables; each draw method picks out its own types with as/is, so an
		/// entry of an unknown type is ignored rather than rejected.
		/// </summary>
		public ArrayList theObjects = new ArrayList();



		/// <summary>
		/// The five geometry nodes are parented to one group node, so adding visuObject to a view
		/// in Draw3D brings all of them along.
		/// </summary>
		public Cursor3dSelectBar(Tool tool) : base(tool)
		{
			this.visuObject = SceneManager.CreateGroupNode();
			this.visuObject.LockDispose = true;


			this.barBoxNode = SceneManager.CreateGeometryNode();
			this.planeNode = SceneManager.CreateGeometryNode();
			this.surfaceNode = SceneManager.CreateGeometryNode();
			this.targetBoxNode = SceneManager.CreateGeometryNode();
			this.cornerBoxNode = SceneManager.CreateGeometryNode();
			this.barBoxNode.Parent = this.visuObject;
			this.planeNode.Parent = this.visuObject;
			this.surfaceNode.Parent = this.visuObject;
			this.targetBoxNode.Parent = this.visuObject;
			this.cornerBoxNode.Parent = this.visuObject;

			// Four of the nodes get a fresh base material so that each can carry its own colour
			// and transparency.
			this.barBoxNode.Material = SceneManager.CreateBaseMaterial();
			this.planeNode.Material = SceneManager.CreateBaseMaterial();
			this.targetBoxNode.Material = SceneManager.CreateBaseMaterial();
			this.cornerBoxNode.Material = SceneManager.CreateBaseMaterial();

			this.barBoxNode.Material.BaseColor = new Color4(1, 0, 0);
			this.barBoxNode.Material.Transparency = 0.6;

			this.planeNode.Material.BaseColor = new Color4(0, 0, 1);

			this.targetBoxNode.Material.BaseColor = new Color4(0, 0, 1);
			this.targetBoxNode.Material.Transparency = 0.6;

			this.cornerBoxNode.Material.BaseColor = new Color4(1, 1, 1);
			this.cornerBoxNode.Material.Transparency = 0.6;

			// Unlike the other four nodes, surfaceNode is not given a material from
			// CreateBaseMaterial before its colour is set.
			this.surfaceNode.Material.BaseColor = new Color4(0, 1, 0);
			this.surfaceNode.Material.Transparency = 0;

			// MakeUnitBox below builds only the arrow triangle lists; the box solid itself comes
			// from this call.
			this.unitBox.Box(new Vector3(1, 1, 1));

			this.MakeUnitBox();
		}




		/// <summary>
		/// Each arrow triangle lies in one side face of the unit cube (z=1, y=0, z=0, y=1) and
		/// narrows to the middle of that face's edge at x=0.
		/// </summary>
		private void MakeUnitBox()
		{
            this.arrowStartTris = new Triangle3List();
            this.arrowEndTris = new Triangle3List();

			// Start arrows run from a base at x=1 to a tip at x=0, so once placed they point back
			// toward the bar's start.
			int hl1 = this.arrowStartTris.Add(new Triangle3(new Vector3(0 ,0.5,1 ),new Vector3(1, 0, 1 ),new Vector3(1, 1, 1 )));
			int hl2 = this.arrowStartTris.Add(new Triangle3(new Vector3(0 ,0  ,0.5),new Vector3(1, 0, 0 ),new Vector3(1, 0, 1 )));
			int hl3 = this.arrowStartTris.Add(new Triangle3(new Vector3(0 ,0.5,0  ),new Vector3(1, 1, 0 ),new Vector3(1, 0, 0 )));
			int hl4 = this.arrowStartTris.Add(new Triangle3(new Vector3(0 ,1  ,0.5),new Vector3(1, 1, 1 ),new Vector3(1, 1, 0 )));

			// End arrows run from a base at x=-1 to a tip at x=0, so the tip lands on whatever x
			// the placement shift puts at zero.
			int hl5 = this.arrowEndTris.Add(new Triangle3(new Vector3(-1,1  ,1  ),new Vector3(-1,0  ,1  ),new Vector3(0,0.5,1  )));
			int hl6 = this.arrowEndTris.Add(new Triangle3(new Vector3(-1,0  ,1  ),new Vector3(-1,0  ,0  ),new Vector3(0,0  ,0.5)));
			int hl7 = this.arrowEndTris.Add(new Triangle3(new Vector3(-1,0  ,0  ),new Vector3(-1,1  ,0  ),new Vector3(0,0.5,0  )));
			int hl8 = this.arrowEndTris.Add(new Triangle3(new Vector3(-1,1  ,0  ),new Vector3(-1,1  ,1  ),new Vector3(0,1  ,0.5)));
		}



		/// <summary>
		/// 2D pass: clears the previous line list, refills it through the flag-gated helpers, then
		/// lets the base cursor draw.
		/// </summary>
		public override void Draw(System.Drawing.Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			this.Lines3DClear();

			// Nothing is collected unless the owning tool is a CadToolNestable; otherwise only the
			// base cursor is drawn, with an empty list.
			if (this.Tool is CadToolNestable) {
				this.lineWidth = 1;
				// Draw_TargetBox depends on the boxed flag and Draw_Boxed on the line flag, as in
				// the 3D pass.
				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.boxed))
                    this.Draw_TargetBox();

				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.line))
                    this.Draw_Boxed();

				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.plane))
                    this.Draw_Plane();

				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.systemAxis))
                    this.Draw_SystemAxis();

				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.systemNodes))
                    this.Draw_SystemNodes();
			}

			// The base cursor is given a zero vector here, not the incoming point.
			base.Draw(graphics, viewMap, new Vector3());
		}



		/// <summary>
		/// Draws every Triangle3List in theObjects; other entries become null and the overload
		/// below skips them.
		/// </summary>
		private void Draw_Plane()
		{
			try {
                foreach (object x in this.theObjects) {
                    Triangle3List tris = x as Triangle3List;

					this.Draw_Plane(tris);
                }
			}
			catch (Exception ex) {
				Logging.Log(this, A.VN.L(5939), ex, LoggingType.Warning);
			}
		}

		/// <summary>
		/// Adds one polyline per usable triangle; exceptions are logged as warnings and the lines
		/// added before the failure stay in the list.
		/// </summary>
		private void Draw_Plane(Triangle3List tris)
		{
			try {
				if (tris != null) {
					foreach (Triangle3 tri in tris) {
						Vector3 ne = new Vector3(0, 0, 0);
						// Triangles with p1 or p2 equal to (0,0,0) by Vector3's ==, or with p2
						// equal to p3, are skipped and add no polyline.
						if (tri.p1 == ne)  continue;
                        if (tri.p2 == ne || (tri.p2 == tri.p3))  continue;

						Poly3 poly = new Poly3();
						int n1 = poly.Points.Add(tri.p1);
						int n2 = poly.Points.Add(tri.p2);
						int n3 = poly.Points.Add(tri.p3);
						this.Lines3DAddPoly(poly);
					}
				}
			}
			catch (Exception ex) {
				Logging.Log(this, A.VN.L(5962), ex, LoggingType.Warning);
			}
		}


		/// <summary>
		/// For each RayXYZ, draws the box of its tagged bar, stretched along the ray, and then the
		/// ray itself as a blue line.
		/// </summary>
		private void Draw_SystemAxis()
		{
            Poly3ExList facesPoly3ExList = null;

            this.lineColor = Color.Blue;
            foreach (object x in this.theObjects) {
                RayXYZ ray = x as RayXYZ;

                if (!(ray == null)) {
                    object tag1c = ray.Tag;

                    BarNcBaseElement foundElement = tag1c is BarNcBaseElement ? (BarNcBaseElement)tag1c : null;
                    if (foundElement != null) {
                        // The unit box faces are extracted lazily, only once a ray with a bar tag
                        // is met, and reused for later rays.
                        if (facesPoly3ExList == null)
                            facesPoly3ExList = (this.unitBox.Clone() as Solid).FacesPolys();

                        bool done = false;
                        Matrix34 mm1 = null;
                        Vector3 sb1 = null;

                        bool r = foundElement.GetBoxParameter(out mm1, out sb1,
                            ((NcBaseNode)foundElement.Bough).Tag as Vector3, ref done);

                        // A failed GetBoxParameter ends the whole pass, so rays after this one are
                        // not drawn at all.
                        if (!r)
                            return;

                        // z1 is the ray parameter that GetLambdaPlumb returns for mm1's origin;
                        // the x shift by -z1 below moves the box start accordingly.
                        double z1 = RayXYZ.GetLambdaPlumb(ray, mm1.Origin);
                        // The box length is replaced by the ray's direction length, so the drawn
                        // box length follows the ray rather than the bar size.
                        sb1.x = ray.Dir.Length;

                        // Reading the product left to right, the unit box is scaled to sb1,
                        // shifted by -z1 in x and by half its y and z size, then placed by mm1.
                        Matrix34 mm2 =  Matrix34.Scaling(sb1.x, sb1.y, sb1.z) *
                                        Matrix34.Translation(-z1, -0.5 * sb1.y, -0.5 * sb1.z) * mm1;

                        foreach (Poly3Ex e in facesPoly3ExList) {
                            foreach (Poly3 poly3 in e.Contours) {
                                Poly3 polyY = new Poly3();
                                foreach (Vector3 vec1 in poly3.Points) {
                                    int n = polyY.Points.Add(mm2.MultPoint(vec1));
                                }
                                this.Lines3DAddPoly(polyY);
                            }
                        }
                    }

                    // Every ray gets its line, whether or not its tag is a bar.
                    this.Lines3DAddLine(new Line3(ray.Org, ray.End));
                }
            }
		}


		/// <summary>
		/// Marks each Vector3 in theObjects with a red four-point polyline.
		/// </summary>
		private void Draw_SystemNodes()
		{
            // Half-size of the marker: for a node at (1,2,3) the points run from (0.95,1.95,2.95)
            // to (1.05,2.05,3.05).
            double d = 0.05;
            this.lineColor = Color.Red;
            foreach (object x in this.theObjects) {
                Vector3 v1 = x as Vector3;

                if (v1 != (Vector3)null) {
                    Poly3 poly = new Poly3();
                    int n = poly.Points.Add(new Vector3(v1.x - d, v1.y - d, v1.z - d));
                    poly.Points.Add(new Vector3(v1.x + d, v1.y - d, v1.z - d));
                    int n3 = poly.Points.Add(new Vector3(v1.x + d, v1.y + d, v1.z + d));
                    int n4 = poly.Points.Add(new Vector3(v1.x - d, v1.y + d, v1.z + d));
                    this.Lines3DAddPoly(poly);
                }
            }
		}


		/// <summary>
		/// Adds each Line3 in theObjects in red; the 2D pass calls this under the line flag.
		/// </summary>
		private void Draw_Boxed()
		{
            this.lineColor = Color.Red;
            foreach (object x in this.theObjects) {
                Line3 line = x as Line3;

                if (!(line == null)) {
                    this.Lines3DAddLine(line);
                }
            }
		}


		/// <summary>
		/// Outlines one bar's box and, if flagged, its arrow and plane; returns early with nothing
		/// drawn when GetBoxParameter fails.
		/// </summary>
		private void Draw_BarElement(BarNcBaseElement barEl, Poly3ExList facesPoly3ExList, bool i)
		{
			bool done = false;
			Matrix34 mm1 = null;
			Vector3 sb1 = null;

			// done is passed by ref and its value after the call chooses the start arrow or the
			// end arrow below.
			bool r = barEl.GetBoxParameter(out mm1, out sb1, ((NcBaseNode)barEl.Bough).Tag as Vector3, ref done);
			if (!r) {
                return;
            }


			// Scale the unit box to sb1, shift it by half its y and z size so mm1's x axis lies
			// halfway through the box's y and z span when the unit box starts at the origin, then
			// place it with mm1.
			Matrix34 mm2 =  Matrix34.Scaling(sb1.x, sb1.y, sb1.z) *
                            Matrix34.Translation(0, -0.5 * sb1.y, -0.5 * sb1.z) * mm1;

			// Both branches add each transformed face contour as a polyline.
			if (i) {
                foreach (Poly3Ex e in facesPoly3ExList) {
                    foreach (Poly3 poly3 in e.Contours) {
                        Poly3 polyY = new Poly3();
                        foreach (Vector3 vec1 in poly3.Points) {
                            int n = polyY.Points.Add(mm2.MultPoint(vec1));
                        }
                        this.Lines3DAddPoly(polyY);
                    }
                }
            }
            else {
                foreach (Poly3Ex e in facesPoly3ExList) {
                    foreach (Poly3 poly3 in e.Contours) {
                        Poly3 polyN = new Poly3();
                        foreach (Vector3 vec2 in poly3.Points) {
                            int n = polyN.Points.Add(mm2.MultPoint(vec2));
                        }
                        this.Lines3DAddPoly(polyN);
                    }
                }
            }

			// Arrows are scaled to 0.25 along x and made 0.01 larger than the box in y and z, so
			// their faces sit just outside the bar's faces.
			if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.boxArrow)) {
                double _dd1 = 0.01;
                Vector3 bc1 = new Vector3(sb1.x, sb1.y + _dd1, sb1.z + _dd1);

                // done selects a start arrow at x=0; otherwise an end arrow is placed at the bar's
                // far end.
                if (done) {
                    // This start placement also drops the arrow by 0.5*(0.02+0.01)=0.015 in z, an
                    // offset the 3D pass does not apply.
                    mm2 =   Matrix34.Scaling(0.25, bc1.y, bc1.z) *
                            Matrix34.Translation(0, -0.5 * bc1.y, -0.5 * bc1.z - 0.5 * (0.02 + _dd1)) * mm1;

                    foreach (Triangle3 tuple4 in this.arrowStartTris) {
                        Triangle3 newTriangle3 = new Triangle3(
                            mm2.MultPoint(tuple4.p1),
                            mm2.MultPoint(tuple4.p2),
                            mm2.MultPoint(tuple4.p3));
                        Poly3 poly = new Poly3();
                        poly.Points.Add(newTriangle3.p1);
                        int n2 = poly.Points.Add(newTriangle3.p2);
                        int n3 = poly.Points.Add(newTriangle3.p3);
                        this.Lines3DAddPoly(poly);
                    }
                }
                else {
                    bc1 = new Vector3(sb1.x, sb1.y + _dd1, sb1.z + _dd1);
                    // Example: with sb1=(2,0.1,0.2) the end arrow spans x from 1.73 to 1.98 (shift
                    // 2-0.02), and y from -0.055 to 0.055 before mm1.
                    mm2 =   Matrix34.Scaling(0.25, bc1.y, bc1.z) *
                            Matrix34.Translation(sb1.x - 0.02, -0.5 * bc1.y, -0.5 * bc1.z) * mm1;

                    foreach (Triangle3 tuple5 in this.arrowEndTris) {
                        Triangle3 newTriangle4 = new Triangle3(
                            mm2.MultPoint(tuple5.p1),
                            mm2.MultPoint(tuple5.p2),
                            mm2.MultPoint(tuple5.p3));
                        Poly3 poly2 = new Poly3();
                        poly2.Points.Add(newTriangle4.p1);
                        int n4 = poly2.Points.Add(newTriangle4.p2);
                        int n5 = poly2.Points.Add(newTriangle4.p3);
                        this.Lines3DAddPoly(poly2);
                    }
                }
            }

            // new box plane:

			if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.boxPlane)) {
				// The plane is reached through the bar's Bough tag (a Vector3), then that vector's
				// PlanePN tag, then the Triangle3List tagged on the plane's point; any missing
				// link skips it.
				Vector3 vec0 = ((NcBaseNode)barEl.Bough).Tag as Vector3;

				if (vec0 != (Vector3)null) {
					PlanePN pln = vec0.Tag as PlanePN;

					if (pln != null) {
						Triangle3List triList = pln.Point.Tag as Triangle3List;
						this.Draw_Plane(triList);
					}
				}
			}
		}


		/// <summary>
		/// 2D pass over bars, targets and corner targets. Targets and corner targets are drawn
		/// through their L bar; true is passed only for BarElementHolder.
		/// </summary>
		private void Draw_TargetBox()
		{
            // All box outlines in this pass share one colour; the holder flag does not change what
            // Draw_BarElement draws.
            this.lineColor = Color.Red;

			// Faces are taken from a clone so that reading them cannot alter the shared unit box.
			Poly3ExList facesPoly3ExList = (this.unitBox.Clone() as Solid).FacesPolys();
            foreach (object x in this.theObjects) {

				BarNcBaseElement barEl = null;
				BarElementHolder tgNc = null;
				BarElementReference cnrTgNc = null;
				// The is tests run in order, so an object matching an earlier type never reaches a
				// later branch; holders and references are drawn through their Element.
				if (x is BarNcBaseElement) {
					barEl = x as BarNcBaseElement;
				}
				else if (x is BarElementHolder) {
					tgNc = x as BarElementHolder;
					if (tgNc != null) {
	                    barEl = tgNc.Element;
                    }
				}
				else if (x is BarElementReference) {
					cnrTgNc = x as BarElementReference;
					if (cnrTgNc != null) {
                        barEl = cnrTgNc.Element;
                    }
				}
                else {
                    continue;
                }

                if (barEl != null) {
				    // True is passed only when the object came in as a BarElementHolder.
				    this.Draw_BarElement(barEl, facesPoly3ExList, tgNc != null);
                }
            }
		}



		/// <summary>
		/// 3D pass: needs a ViewMap3D and an existing visuObject, and otherwise returns without
		/// touching any geometry.
		/// </summary>
		public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
		{
			ViewMap3D viewMap3D = viewMap as ViewMap3D;
			if (viewMap3D == null)
				return;

			if (this.visuObject == null)
				return;


			// Every frame starts from empty nodes and lines, so nothing drawn in an earlier frame
			// survives unless it is added again.
			this.visuObject.Lines3D.Clear();
			
			this.barBoxNode.ClearGeometry();
			this.planeNode.ClearGeometry();
			this.surfaceNode.ClearGeometry();
			this.targetBoxNode.ClearGeometry();
			this.cornerBoxNode.ClearGeometry();


			// Without a CadToolNestable the nodes stay empty, but visuObject is still added to the
			// view at the end.
			CadToolNestable cadTool = this.Tool as CadToolNestable;

			if (cadTool != null) {
				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.boxed))
				{
					this.Draw3D_TargetBox(cadTool);
				}

				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.line))
				{
                    this.Draw3D_Lines();
				}

				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.plane))
				{
                    this.Draw3D_Plane();
                    // Corner crosses are drawn only while the tool reports IsCursor, and only
                    // together with the plane flag.
                    if (cadTool.IsCursor)
                        this.Draw3D_CnrOnSurfaceOrPlane();
				}

				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.systemAxis))
				{
                    this.Draw3D_SystemAxis();
				}

				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.systemNodes))
				{
                    this.Draw3D_SystemNodes();
				}

				if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.surfaceUnderCursor)) {
					// The surface under the cursor is shown only where the tool reports no plane
					// at the point.
					if (!cadTool.IsPlaneExsisting(point))
						this.Draw3D_SurfaceUnderCursor(cadTool, point);
				}
			}

			// Called on each frame, after all nodes have been refilled.
			viewMap3D.AddVisuObject(this.visuObject);
		}




		/// <summary>
		/// Fills surfaceNode with the triangles found under the point by Cursor3dUniversal; a null
		/// result leaves it empty.
		/// </summary>
		private void Draw3D_SurfaceUnderCursor(CadToolNestable cadTool, Vector3 point)
		{
			try {
                Triangle3List tris = Cursor3dUniversal.SurfaceUnderCursor(cadTool, point);
                if (tris == null)
                    return;

                // Each triangle becomes one face; its texture coordinates are just the vertex x
                // and y.
                foreach (Triangle3 drawTri in tris) {
                    this.surfaceNode.AddVertex(drawTri.p1, new Vector2(drawTri.p1.x, drawTri.p1.y));
                    this.surfaceNode.AddVertex(drawTri.p2, new Vector2(drawTri.p2.x, drawTri.p2.y));
                    this.surfaceNode.AddVertex(drawTri.p3, new Vector2(drawTri.p3.x, drawTri.p3.y));
                    this.surfaceNode.AddFace();
                }
			}
			catch (Exception ex) {
				Logging.Log(this, A.VN.L(5999), ex, LoggingType.Warning);
                // On failure the node is cleared so that no partly built surface is shown.
                this.surfaceNode.ClearGeometry();
			}
		}





		/// <summary>
		/// 3D counterpart of Draw_SystemAxis: fills barBoxNode with each ray's box, adds white box
		/// edges, then a line for the ray.
		/// </summary>
		private void Draw3D_SystemAxis()
		{
			try {
				Poly3ExList facesPoly3ExList = null;
				Triangle3List tris = null;

				this.lineColor = Color.Blue;

                foreach (object x in this.theObjects) {

					RayXYZ ray = x as RayXYZ;
					if (ray != null) {
						BarNcBaseElement spnEl = ray.Tag as BarNcBaseElement;
						if (spnEl != null) {
							// Faces and their tessellation are built once per call, on the first
							// ray whose tag is a bar.
							if (facesPoly3ExList == null) {
							    facesPoly3ExList = (this.unitBox.Clone() as Solid).FacesPolys();

							    tris = new Triangle3List();
							    foreach (Poly3Ex faceAkku in facesPoly3ExList) {
								    Triangle3List faceTriAkku = Tesselator.Tesselate(faceAkku);
                                    if (faceTriAkku != null) {
								        tris.AddRange(faceTriAkku);
                                    }
							    }
                            }

							bool done = false;
							Matrix34 mm1 = null;
							Vector3 sb1 = null;

							bool r = spnEl.GetBoxParameter(out mm1, out sb1, ((NcBaseNode)spnEl.Bough).Tag as Vector3, ref done);
							// A failed box lookup returns from the method, so this and any later
							// rays get no line.
							if (!r) {
                                return;
                            }

							// As in the 2D pass, the box is stretched to the ray's length and
							// shifted back by the plumb parameter z1.
							double z1 = RayXYZ.GetLambdaPlumb(ray, mm1.Origin);
							sb1.x = ray.Dir.Length;

							Matrix34 mm2 =  Matrix34.Scaling(sb1.x, sb1.y, sb1.z) *
                                            Matrix34.Translation(-z1, -0.5 * sb1.y, -0.5 * sb1.z) * mm1;

							foreach (Triangle3 tri1 in tris) {
                                Triangle3 newTriangle1 = new Triangle3(
                                    mm2.MultPoint(tri1.p1),
                                    mm2.MultPoint(tri1.p2),
                                    mm2.MultPoint(tri1.p3));
								this.barBoxNode.AddVertex(newTriangle1.p1, new Vector2(newTriangle1.p1.x, newTriangle1.p1.y));
								this.barBoxNode.AddVertex(newTriangle1.p2, new Vector2(newTriangle1.p2.x, newTriangle1.p2.y));
								this.barBoxNode.AddVertex(newTriangle1.p3, new Vector2(newTriangle1.p3.x, newTriangle1.p3.y));
								this.barBoxNode.AddFace();
							}

                            Color4 col1 = new Color4(1, 1, 1);
                            foreach (Poly3Ex e in facesPoly3ExList) {
                                foreach (Poly3 poly3 in e.Contours) {
                                    int i = 0;
                                    // Segments join consecutive contour points only; no segment
                                    // from the last point back to the first is added here.
                                    while (i < (poly3.Points.Count - 1)) {
                                        ColoredLine3 cline = new ColoredLine3();
                                        cline.Line.p1.CopyValuesFrom(mm2.MultPoint(poly3.Points[i    ]));
                                        cline.Line.p2.CopyValuesFrom(mm2.MultPoint(poly3.Points[i + 1]));
                                        cline.Color = col1;
                                        cline.Endless = false;
                                        cline.ParentNode = this.visuObject;
                                        int n = this.visuObject.Lines3D.Add(cline);
                                        i++;
                                    }
                                }
                            }
						}

						// Added for every ray, even when its tag is not a bar.
						ColoredLine3 cline1 = new ColoredLine3();
						cline1.Color = new Color4(255, 0, 0);
						cline1.Line.p1.CopyValuesFrom(ray.Org);
						cline1.Line.p2.CopyValuesFrom(ray.End);
						cline1.Endless = false;
						cline1.ParentNode = this.visuObject;
						int n1 = this.visuObject.Lines3D.Add(cline1);
					}
                }
			}
			catch (Exception ex) {
				Logging.Log(this, A.VN.L(6048), ex, LoggingType.Warning);
			}
		}


		/// <summary>
		/// Only the first Vector3 found gets a cross; the return ends the scan.
		/// </summary>
		private void Draw3D_SystemNodes()
		{
            foreach (object x in this.theObjects) {
                Vector3 node = x as Vector3;

                if (node != (Vector3)null) {
                    this.Draw3D_Cross(node, new Color4(1, 0, 0));
                    return;
                }
            }
		}



		/// <summary>
		/// Draws the first Line3 in theObjects and stops at the break, so later lines are not shown
		/// in 3D.
		/// </summary>
		private void Draw3D_Lines()
		{
            foreach (object x in this.theObjects) {
                Line3 line = x as Line3;

                if (line != null) {
                    ColoredLine3 cline = new ColoredLine3();
                    cline.Color = new Color4(255, 0, 0);
                    cline.Line.p1.CopyValuesFrom(line.p1);
                    cline.Line.p2.CopyValuesFrom(line.p2);
                    cline.Endless = false;
                    cline.ParentNode = this.visuObject;
                    int n = this.visuObject.Lines3D.Add(cline);

                    // With the cross flag, both end points of that line get a red axis cross as
                    // well.
                    if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.cross))
                    {
                        this.Draw3D_Cross(line.p1, new Color4(1, 0, 0));
                        this.Draw3D_Cross(line.p2, new Color4(1, 0, 0));
                    }

                    break;
                }
			}
		}




		/// <summary>
		/// Fills the three box nodes according to object kind, adds red outline edges, and adds
		/// arrows and tagged planes to planeNode.
		/// </summary>
		private void Draw3D_TargetBox(CadToolNestable cadTool)
		{
			try {
			    // The unit box is tessellated once per call, and the same triangle list is reused
			    // for every object.
			    Poly3ExList facesPoly3ExList = (this.unitBox.Clone() as Solid).FacesPolys();

			    Triangle3List tris = new Triangle3List();
			    foreach (Poly3Ex faceAkku in facesPoly3ExList) {
				    Triangle3List faceTriAkku = Tesselator.Tesselate(faceAkku);
                    if (faceTriAkku != null) {
					    tris.AddRange(faceTriAkku);
                    }
			    }

                // mm1, sb1 and done live outside the loop; done is passed by ref, so each call
                // starts from the value the previous object left.
                Matrix34 mm1 = null;
                Vector3 sb1 = null;
                bool done = false;
                // margin is 0 on every path here, so the size additions and x shift below leave
                // the box unchanged; a margin m would lengthen each side by m and shift x by -m/2.
                double margin = 0;

                foreach (object x in this.theObjects) {

				    BarNcBaseElement barEl = null;
				    BarElementHolder tgNc = null;
				    BarElementReference cnrTgNc = null;

				    // Same ordered type tests as the 2D pass: the first matching type decides
				    // which node the box goes into.
				    if (x is BarNcBaseElement) {
					    barEl = x as BarNcBaseElement;
				    }
				    else if (x is BarElementHolder) {
					    tgNc = x as BarElementHolder;
					    if (tgNc != null) {
	                        barEl = tgNc.Element;
                        }
				    }
				    else if (x is BarElementReference) {
					    cnrTgNc = x as BarElementReference;
					    if (cnrTgNc != null) {
                            barEl = cnrTgNc.Element;
                            margin = 0;
                        }
				    }
                    else {
                        continue;
                    }

                    if (barEl != null) {
                        // An object whose box cannot be computed is skipped, and the loop goes on
                        // to the next one.
                        bool r = barEl.GetBoxParameter(out mm1, out sb1, ((NcBaseNode)barEl.Bough).Tag as Vector3, ref done);
                        if (!r) {
                            continue;
                        }

                        sb1.x += margin;
                        sb1.y += margin;
                        sb1.z += margin;

                        // Scale to the box size, shift by half of sb1.y and sb1.z (and half the
                        // margin in x), then place with mm1.
                        Matrix34 mm2 =  Matrix34.Scaling(sb1.x, sb1.y, sb1.z) *
                                        Matrix34.Translation(-0.5 * margin, -0.5 * sb1.y, -0.5 * sb1.z) * mm1;

                        // Holders go to targetBoxNode (blue), references to cornerBoxNode (white)
                        // and plain bars to barBoxNode (red), all at 0.6 transparency.
                        if (tgNc != null) {
                            foreach (Triangle3 tri2 in tris) {
                                Triangle3 newTriangle1 = new Triangle3(
                                    mm2.MultPoint(tri2.p1),
                                    mm2.MultPoint(tri2.p2),
                                    mm2.MultPoint(tri2.p3));
                                this.targetBoxNode.AddVertex(newTriangle1.p1, new Vector2(newTriangle1.p1.x, newTriangle1.p1.y));
                                this.targetBoxNode.AddVertex(newTriangle1.p2, new Vector2(newTriangle1.p2.x, newTriangle1.p2.y));
                                this.targetBoxNode.AddVertex(newTriangle1.p3, new Vector2(newTriangle1.p3.x, newTriangle1.p3.y));
                                this.targetBoxNode.AddFace();
                            }
				        }
				        else if (cnrTgNc != null) {
                            foreach (Triangle3 tri3 in tris) {
                                Triangle3 newTriangle2 = new Triangle3(
                                    mm2.MultPoint(tri3.p1),
                                    mm2.MultPoint(tri3.p2),
                                    mm2.MultPoint(tri3.p3));
                                this.cornerBoxNode.AddVertex(newTriangle2.p1, new Vector2(newTriangle2.p1.x, newTriangle2.p1.y));
                                this.cornerBoxNode.AddVertex(newTriangle2.p2, new Vector2(newTriangle2.p2.x, newTriangle2.p2.y));
                                this.cornerBoxNode.AddVertex(newTriangle2.p3, new Vector2(newTriangle2.p3.x, newTriangle2.p3.y));
                                this.cornerBoxNode.AddFace();
                            }
                        }
                        else {
                            foreach (Triangle3 tri4 in tris) {
                                Triangle3 newTriangle = new Triangle3(
                                    mm2.MultPoint(tri4.p1),
                                    mm2.MultPoint(tri4.p2),
                                    mm2.MultPoint(tri4.p3));
                                this.barBoxNode.AddVertex(newTriangle.p1, new Vector2(newTriangle.p1.x, newTriangle.p1.y));
                                this.barBoxNode.AddVertex(newTriangle.p2, new Vector2(newTriangle.p2.x, newTriangle.p2.y));
                                this.barBoxNode.AddVertex(newTriangle.p3, new Vector2(newTriangle.p3.x, newTriangle.p3.y));
                                this.barBoxNode.AddFace();
                            }
                        }


                        // Outline edges are width 2 and stay on top, so they remain visible
                        // through the translucent boxes.
                        Color4 col3 = new Color4(System.Drawing.Color.Red);
                        foreach (Poly3Ex e in facesPoly3ExList) {
                            foreach (Poly3 poly3 in e.Contours) {
                                int i = 0;
                                while (i < (poly3.Points.Count - 1)) {
                                    this.Draw3DAddLine(mm2.MultPoint(poly3.Points[i]), mm2.MultPoint(poly3.Points[i + 1]), 2, true, col3);
                                    i++;
                                }
                            }
                        }



				        // Arrows are added to planeNode and take its blue material, not the box
				        // colour.
				        if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.boxArrow)) {
					        double _dd1 = 0.01;
                            Vector3 bc1 = new Vector3(sb1.x, sb1.y + _dd1, sb1.z + _dd1);

						    // The start arrow's tip sits at x=0 of mm1; unlike the 2D pass, no
						    // extra z drop is applied.
						    if (done) {
                                mm2 =   Matrix34.Scaling(0.25, bc1.y, bc1.z) *
                                        Matrix34.Translation(0, -0.5 * bc1.y, -0.5 * bc1.z) * mm1;

							    foreach (Triangle3 tuple6 in this.arrowStartTris) {
								    Triangle3 newTriangle5 = new Triangle3(
                                        mm2.MultPoint(tuple6.p1),
                                        mm2.MultPoint(tuple6.p2),
                                        mm2.MultPoint(tuple6.p3));
								    this.planeNode.AddVertex(newTriangle5.p1, new Vector2(newTriangle5.p1.x, newTriangle5.p1.y));
								    this.planeNode.AddVertex(newTriangle5.p2, new Vector2(newTriangle5.p2.x, newTriangle5.p2.y));
								    this.planeNode.AddVertex(newTriangle5.p3, new Vector2(newTriangle5.p3.x, newTriangle5.p3.y));
								    this.planeNode.AddFace();
							    }
						    }
						    else {
                                bc1 = new Vector3(sb1.x, sb1.y + _dd1, sb1.z + _dd1);
                                // The end arrow's tip lands at sb1.x - margin, which is the bar's
                                // end while margin is 0.
                                mm2 =   Matrix34.Scaling(0.25, bc1.y, bc1.z) *
									    Matrix34.Translation(sb1.x - margin, -0.5 * bc1.y, -0.5 * bc1.z) * mm1;

							    foreach (Triangle3 tuple7 in this.arrowEndTris) {
								    Triangle3 newTriangle6 = new Triangle3(
                                        mm2.MultPoint(tuple7.p1),
                                        mm2.MultPoint(tuple7.p2),
                                        mm2.MultPoint(tuple7.p3));
								    this.planeNode.AddVertex(newTriangle6.p1, new Vector2(newTriangle6.p1.x, newTriangle6.p1.y));
								    this.planeNode.AddVertex(newTriangle6.p2, new Vector2(newTriangle6.p2.x, newTriangle6.p2.y));
								    this.planeNode.AddVertex(newTriangle6.p3, new Vector2(newTriangle6.p3.x, newTriangle6.p3.y));
								    this.planeNode.AddFace();
							    }
						    }
					    }

                        // new box plane:

					    if (FlagSet.AnyFlagsSet(this.flags, Cursor3dSelectBarFlags.boxPlane)) {
						    // Same tag chain as in Draw_BarElement; the resulting triangles are
						    // drawn by Draw3D_Plane into planeNode with cyan edges.
						    Vector3 vec0 = ((NcBaseNode)barEl.Bough).Tag as Vector3;

						    if (vec0 != (Vector3)null) {
							    PlanePN pln = vec0.Tag as PlanePN;

							    if (pln != null) {
								    Triangle3List triList = pln.Point.Tag as Triangle3List;
								    this.Draw3D_Plane(triList);
							    }
						    }
					    }
				    }
                }
			}
			catch (Exception ex) {
				Logging.Log(this, A.VN.L(6081), ex, LoggingType.Warning);
			}
        }


		/// <summary>
		/// Adds one finite line to visuObject's line list; a null colour leaves the ColoredLine3
		/// default colour in place.
		/// </summary>
		private void Draw3DAddLine(Vector3 p1, Vector3 p2, float width, bool stayOnTop, Color4 color)
		{
			ColoredLine3 cline = new ColoredLine3();
			if (color != (Color4)null)
				cline.Color = color;
			cline.Line.p1.CopyValuesFrom(p1);
			cline.Line.p2.CopyValuesFrom(p2);
			cline.Endless = false;
			cline.StayOnTop = stayOnTop;
			cline.ParentNode = this.visuObject;
			cline.Width = width;
			int n = this.visuObject.Lines3D.Add(cline);
		}


        /// <summary>
        /// zeichnet die FleckTriangles
        /// </summary>
		private void Draw3D_Plane(Triangle3List tris)
		{
			try {
                if (tris != null) {
					// All plane triangles go into planeNode, whichever caller they come from.
					IGeometryNode geoNode = this.planeNode;

					Color4 col1 = new Color4(System.Drawing.Color.Cyan);
	                // Neighbour data is computed before the skip test, so skipped degenerate
	                // triangles still take part in it.
	                TriangleNeighbours.FindNeighbours(tris);

					foreach (Triangle3 tri in tris) {
						Vector3 ne = new Vector3(0, 0, 0);
						// Triangles with p1 or p2 equal to (0,0,0) by Vector3's ==, or with p2
						// equal to p3, are skipped and add no face or edge.
						if (tri.p1 == ne)  continue;
                        if (tri.p2 == ne || (tri.p2 == tri.p3))  continue;

						geoNode.AddVertex(tri.p1, new Vector2(tri.p1.x, tri.p1.y));
						geoNode.AddVertex(tri.p2, new Vector2(tri.p2.x, tri.p2.y));
						geoNode.AddVertex(tri.p3, new Vector2(tri.p3.x, tri.p3.y));
						geoNode.AddFace();

						// The second face swaps p1 and p3 of a clone, so each triangle exists in
						// both windings.
						Triangle3 cloneTri = tri.Clone() as Triangle3;
						Vector3 phase = cloneTri.p1;
						cloneTri.p1 = cloneTri.p3;
						cloneTri.p3 = phase;
						geoNode.AddVertex(cloneTri.p1, new Vector2(cloneTri.p1.x, cloneTri.p1.y));
						geoNode.AddVertex(cloneTri.p2, new Vector2(cloneTri.p2.x, cloneTri.p2.y));
						geoNode.AddVertex(cloneTri.p3, new Vector2(cloneTri.p3.x, cloneTri.p3.y));
						geoNode.AddFace();

						// Edge flags 0, 1 and 2 belong to the edges p1-p2, p2-p3 and p3-p1; only
						// edges with the flag unset get a cyan line of width 3.
						if (!TriangleNeighbours.TriangleGetFlag(tri, 0))
							this.Draw3DAddLine(tri.p1, tri.p2, 3, true, col1);

						if (!TriangleNeighbours.TriangleGetFlag(tri, 1))
							this.Draw3DAddLine(tri.p2, tri.p3, 3, true, col1);

						if (!TriangleNeighbours.TriangleGetFlag(tri, 2))
							this.Draw3DAddLine(tri.p3, tri.p1, 3, true, col1);
					}
				}
			}
			catch (Exception ex) {
				Logging.Log(this, A.VN.L(6102), ex, LoggingType.Warning);
                // Clearing planeNode on failure also removes arrows and planes added earlier in
                // the same frame by Draw3D_TargetBox.
                this.planeNode.ClearGeometry();
			}
		}


		/// <summary>
		/// Passes each theObjects entry cast to Triangle3List; non-list entries become null and
		/// draw nothing.
		/// </summary>
		private void Draw3D_Plane()
		{
			try {
				foreach (object x in this.theObjects) {
                    Triangle3List tris = x as Triangle3List;

					this.Draw3D_Plane(tris);
				}
			}
			catch (Exception ex) {
				Logging.Log(this, A.VN.L(6139), ex, LoggingType.Warning);
                this.planeNode.ClearGeometry();
			}
		}



		/// <summary>
		/// Adds three segments of length 0.2 centred on node, one along each axis; for (1,2,3) the
		/// x segment runs from (0.9,2,3) to (1.1,2,3).
		/// </summary>
		private void Draw3D_Cross(Vector3 node, Color4 col)
		{
			if (node == null)
				return;

			ColoredLine3 cline = new ColoredLine3();
			cline.Color = col;
			cline.Line.p1.CopyValuesFrom(node);
			cline.Line.p1.x -= 0.1;
			cline.Line.p2.CopyValuesFrom(node);
			cline.Line.p2.x += 0.1;
			cline.Endless = false;
			cline.ParentNode = this.visuObject;
			int n = this.visuObject.Lines3D.Add(cline);

			cline = new ColoredLine3();
			cline.Color = col;
			cline.Line.p1.CopyValuesFrom(node);
			cline.Line.p1.y -= 0.1;
			cline.Line.p2.CopyValuesFrom(node);
			cline.Line.p2.y += 0.1;
			cline.Endless = false;
			cline.ParentNode = this.visuObject;
			int m = this.visuObject.Lines3D.Add(cline);

			cline = new ColoredLine3();
			cline.Color = col;
			cline.Line.p1.CopyValuesFrom(node);
			cline.Line.p1.z -= 0.1;
			cline.Line.p2.CopyValuesFrom(node);
			cline.Line.p2.z += 0.1;
			cline.Endless = false;
			cline.ParentNode = this.visuObject;
			int k = this.visuObject.Lines3D.Add(cline);
		}



        /// <summary>
        /// zeichnet die CnrOnSurface bzw. Unterseite-Prüfung
        /// </summary>
		private void Draw3D_CnrOnSurfaceOrPlane()
		{
            // For every plane triangle with a null Tag, marks each vertex that is not (0,0,0) with
            // a red cross.
            foreach (object x in this.theObjects) {
                Triangle3List tris = x as Triangle3List;

                if (tris != null) {
                    foreach (Triangle3 tri in tris) {
                        if (tri.Tag == null) {
                            Vector3 ne = new Vector3(0, 0, 0);
                            if (tri.p1 != ne)  Draw3D_Cross(tri.p1, new Color4(1, 0, 0));
                            if (tri.p2 != ne)  Draw3D_Cross(tri.p2, new Color4(1, 0, 0));
                            if (tri.p3 != ne)  Draw3D_Cross(tri.p3, new Color4(1, 0, 0));
                        }
                    }
                }
            }
		}




		/// <summary>
		/// Empties the whole list; the next draw shows nothing until new objects are added.
		/// </summary>
		public void ClearObjects()
		{
			this.theObjects.Clear();
		}



		/// <summary>
		/// Removes every entry whose runtime type is counterPartType or derives from it.
		/// </summary>
		private void ClearTypedObjects(Type counterPartType)
		{
			ArrayList removes = new ArrayList();

            // Matches are gathered first and removed afterwards, because changing an ArrayList
            // during its foreach makes the enumerator throw; a null entry would throw at GetType.
            foreach (object x in this.theObjects) {
				Type objType = x.GetType();
				if (!(objType.Equals(counterPartType) || objType.IsSubclassOf(counterPartType)))
					continue;

				int n = removes.Add(x);
			}

            // Remove drops one occurrence per call, and a duplicate is gathered once for each of
            // its entries, so all copies go.
            foreach (object x in removes) {
				this.theObjects.Remove(x);
			}
		}


		/// <summary>
		/// Corner targets are removed only if BarElementReference derives from BarElementHolder.
		/// </summary>
		public void ClearTargetBars()
		{
			this.ClearTypedObjects(typeof(BarElementHolder));
		}

		public void ClearBars()
		{
			this.ClearTypedObjects(typeof(BarNcBaseElement));
		}

		public void ClearPlanes()
		{
			this.ClearTypedObjects(typeof(Triangle3List));
		}

		public void ClearPlanePNs()
		{
			this.ClearTypedObjects(typeof(PlanePN));
		}

		public void ClearLines()
		{
			this.ClearTypedObjects(typeof(Line3));
		}

		public void ClearSystemNodes()
		{
			this.ClearTypedObjects(typeof(Vector3));
		}






		/// <summary>
		/// Bars, targets, planes and lines are simply appended; duplicates are kept and drawn once
		/// for each entry.
		/// </summary>
		public void AddBar(BarNcBaseElement Bar)
		{
			int i = this.theObjects.Add(Bar);
		}

		internal void AddTarget(BarElementHolder target)
		{
			int i = this.theObjects.Add(target);
		}

		public void AddPlane(Triangle3List triList)
		{
			int i = this.theObjects.Add(triList);
		}

		public void AddLine(Line3 line)
		{
			int i = this.theObjects.Add(line);
		}






		/// <summary>
		/// The flag set is read on every draw, so a change takes effect on the next Draw or Draw3D.
		/// </summary>
		public Cursor3dSelectBarFlags cursorFlags
		{
			get { return this.flags; }
			set { this.flags = value; }
		}

		/// <summary>
		/// A replacement solid is cloned for every later box; the arrows from MakeUnitBox are not
		/// rebuilt, and the scale and shift math still treats the solid as a unit box.
		/// </summary>
		public Solid TheUnitBox
		{
			set { this.unitBox = value; }
		}

	}
}
