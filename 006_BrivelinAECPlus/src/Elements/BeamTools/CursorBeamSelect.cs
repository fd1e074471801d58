/*
 * Keeps a mixed list of cursor feedback objects (beams, target and transparent beams, triangle
 * planes, PlanePN planes, lines, axis rays and node points) and draws them in two ways: as
 * polylines in Draw, or as filled geometry and colored lines in Draw3D. Callers fill theObjects
 * through the Add methods and empty it one kind at a time through the Clear methods. Each drawing
 * routine walks the same list and picks out the items of one type, and the flags decide which
 * kinds are drawn. Draw3D clears the five geometry nodes and the line list under visuObject at the
 * start of every call, then rebuilds them and hands visuObject to the 3D view. Beam boxes are all
 * made from one unit box solid, scaled and placed with each beam's box matrix, and
 * AddTransparentBeam must be followed by ClearTransparentBeams because only the second puts the
 * hidden beam back into the document view.
 */
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Tools;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace Brivelin.AECPlus.Elements.BeamTools
{
    /// <summary>
    /// Cursor whose drawing content sits in theObjects and is filtered by cursorFlags; it owns one
    /// group node holding five child geometry nodes, each with its own color, which Draw3D empties
    /// and refills on every call.
    /// </summary>
    public class CursorBeamSelect : Cursor
	{
		/// <summary>
		/// Arrow mesh of four triangles whose corners at x = 1 form a unit square in y and z and
		/// which taper to the midpoints of that square's edges at x = 0; it is scaled to a quarter
		/// unit and placed at the box start when GetBoxParameter sets its ref flag.
		/// </summary>
		Triangle3List forwardArrow;

		/// <summary>
		/// Mirror of forwardArrow spanning x from -1 to 0 and also tapering toward x = 0, so once
		/// it is translated to the far end of a box its narrow side faces that end.
		/// </summary>
		Triangle3List backwardArrow;

		/// <summary>
		/// Heterogeneous content list: items of any type can be added, and each Draw routine uses
		/// only the types it recognises, passing over the rest without error.
		/// </summary>
		public ArrayList theObjects = new ArrayList();

		/// <summary>
		/// By default only beam boxes are drawn; every other kind in theObjects stays hidden until
		/// its flag is set.
		/// </summary>
		private CursorBeamSelectFlags flags = CursorBeamSelectFlags.boxed;

		/// <summary>
		/// Template solid for every beam box; the constructor makes it a 1 by 1 by 1 box, and each
		/// draw clones it before reading its faces.
		/// </summary>
		private CySolid.Solid unitBox = new CySolid.Solid();

		/// <summary>
		/// Transparent beams whose boughs AddTransparentBeam removed from the document view, kept
		/// so that ClearTransparentBeams can reinsert exactly those boughs.
		/// </summary>
		private List<TransparentBeam> transparentBeams = new List<TransparentBeam>();

		/// <summary>
		/// Red, 75 percent transparent geometry for plain beam boxes and for system-axis boxes.
		/// </summary>
		private IGeometryNode beamNode;

		/// <summary>
		/// Blue geometry for planes and for the end arrows that DrawBoxes3D adds.
		/// </summary>
		private IGeometryNode planeNode;

		/// <summary>
		/// Green opaque geometry for the hip bird mouth corner and for the surface under the
		/// cursor.
		/// </summary>
		private IGeometryNode highlightNode;

		/// <summary>
		/// Blue translucent geometry used only for TargetBeam boxes.
		/// </summary>
		private IGeometryNode targetBeamNode;

		/// <summary>
		/// White translucent geometry used only for TransparentBeam boxes.
		/// </summary>
		private IGeometryNode transparentBeamNode;

		/// <summary>
		/// Setting replaces the whole mask, so callers must combine every wanted flag before
		/// assigning it.
		/// </summary>
		public CursorBeamSelectFlags cursorFlags
		{
			get
			{
				return this.flags;
			}
			set
			{
				this.flags = value;
			}
		}

		/// <summary>
		/// Write-only; a replacement solid takes effect from the next draw on, because every draw
		/// clones whatever unitBox holds at that time.
		/// </summary>
		public CySolid.Solid TheUnitBox
		{
			set
			{
				this.unitBox = value;
			}
		}

		/// <summary>
		/// Builds the scene group and its five geometry nodes, colors them, prepares the unit box
		/// and the arrow meshes, and releases transparent beams still held by a CursorBeamSelect
		/// the tool already carries.
		/// </summary>
		public CursorBeamSelect(Tool tool) : base(tool)
		{
			this.visuObject = SceneManager.CreateGroupNode();
			this.visuObject.LockDispose = true;
			this.beamNode = SceneManager.CreateGeometryNode();
			this.planeNode = SceneManager.CreateGeometryNode();
			this.highlightNode = SceneManager.CreateGeometryNode();
			this.targetBeamNode = SceneManager.CreateGeometryNode();
			this.transparentBeamNode = SceneManager.CreateGeometryNode();
			// All five geometry nodes are parented to the one group, so adding the group to a view
			// in Draw3D shows them together.
			this.beamNode.Parent = this.visuObject;
			this.planeNode.Parent = this.visuObject;
			this.highlightNode.Parent = this.visuObject;
			this.targetBeamNode.Parent = this.visuObject;
			this.transparentBeamNode.Parent = this.visuObject;
			// highlightNode gets no new base material here; only the color and opacity of the
			// material it already has are set below.
			this.beamNode.Material = SceneManager.CreateBaseMaterial();
			this.planeNode.Material = SceneManager.CreateBaseMaterial();
			this.targetBeamNode.Material = SceneManager.CreateBaseMaterial();
			this.transparentBeamNode.Material = SceneManager.CreateBaseMaterial();
			this.beamNode.Material.BaseColor = new Color4(1.0, 0.0, 0.0);
			this.beamNode.Material.Transparency = 0.75;
			this.planeNode.Material.BaseColor = new Color4(0.0, 0.0, 1.0);
			this.targetBeamNode.Material.BaseColor = new Color4(0.0, 0.0, 1.0);
			this.targetBeamNode.Material.Transparency = 0.75;
			this.transparentBeamNode.Material.BaseColor = new Color4(1.0, 1.0, 1.0);
			this.transparentBeamNode.Material.Transparency = 0.75;
			this.highlightNode.Material.BaseColor = new Color4(0.0, 1.0, 0.0);
			this.highlightNode.Material.Transparency = 0.0;
			// Box is called on the solid created by the field initializer, giving the unit
			// template that the box routines later scale per beam.
			this.unitBox.Box(new Vector3(1.0, 1.0, 1.0));
			this.CreateArrows();
			// If the tool already holds a CursorBeamSelect, its transparent beams are released
			// through ClearTransparentBeams so their boughs go back into the document view;
			// without a document this step is skipped.
			bool flag = tool.Cursor != null && tool.Cursor is CursorBeamSelect;
			if (flag)
			{
				bool flag2 = tool.Document != null;
				if (flag2)
				{
					((CursorBeamSelect)tool.Cursor).ClearTransparentBeams(tool.Document);
				}
			}
		}

		/// <summary>
		/// Builds both arrow meshes in local unit coordinates; each holds four triangles, one per
		/// side of the square cross-section, with no cap at either end, so drawn as polylines they
		/// show as four outlined faces.
		/// </summary>
		private void CreateArrows()
		{
			this.forwardArrow = new Triangle3List();
			this.backwardArrow = new Triangle3List();
			int num = this.forwardArrow.Add(new Triangle3(new Vector3(0.0, 0.5, 1.0), new Vector3(1.0, 0.0, 1.0), new Vector3(1.0, 1.0, 1.0)));
			this.forwardArrow.Add(new Triangle3(new Vector3(0.0, 0.0, 0.5), new Vector3(1.0, 0.0, 0.0), new Vector3(1.0, 0.0, 1.0)));
			int num2 = this.forwardArrow.Add(new Triangle3(new Vector3(0.0, 0.5, 0.0), new Vector3(1.0, 1.0, 0.0), new Vector3(1.0, 0.0, 0.0)));
			int num3 = this.forwardArrow.Add(new Triangle3(new Vector3(0.0, 1.0, 0.5), new Vector3(1.0, 1.0, 1.0), new Vector3(1.0, 1.0, 0.0)));
			this.backwardArrow.Add(new Triangle3(new Vector3(-1.0, 1.0, 1.0), new Vector3(-1.0, 0.0, 1.0), new Vector3(0.0, 0.5, 1.0)));
			int num4 = this.backwardArrow.Add(new Triangle3(new Vector3(-1.0, 0.0, 1.0), new Vector3(-1.0, 0.0, 0.0), new Vector3(0.0, 0.0, 0.5)));
			int num5 = this.backwardArrow.Add(new Triangle3(new Vector3(-1.0, 0.0, 0.0), new Vector3(-1.0, 1.0, 0.0), new Vector3(0.0, 0.5, 0.0)));
			int num6 = this.backwardArrow.Add(new Triangle3(new Vector3(-1.0, 1.0, 0.0), new Vector3(-1.0, 1.0, 1.0), new Vector3(0.0, 1.0, 0.5)));
		}

		/// <summary>
		/// The 2D overlay is drawn only while the tool is a ToolNestable. Lines are cleared first
		/// so that nothing from the previous frame remains. DrawBoxes2D is gated on the boxed flag
		/// and DrawLines2D on the line flag, as in Draw3D.
		/// </summary>
		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			this.Lines3DClear();
			bool flag = this.Tool is ToolNestable;
			if (flag)
			{
				// All 2D feedback uses a line width of 2; the individual routines below change
				// only lineColor.
				this.lineWidth = 2;
				// The checks run in a fixed order, which is also the drawing order: boxes, lines,
				// planes, system axes, then system nodes.
				bool flag2 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.boxed);
				if (flag2)
				{
					this.DrawBoxes2D();
				}
				bool flag3 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.line);
				if (flag3)
				{
					this.DrawLines2D();
				}
				bool flag4 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.plane);
				if (flag4)
				{
					this.DrawPlanes2D();
				}
				bool flag5 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.systemAxis);
				if (flag5)
				{
					this.DrawSystemAxis2D();
				}
				bool flag6 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.systemNodes);
				if (flag6)
				{
					this.DrawSystemNodes2D();
				}
			}
			// base.Draw is called whether or not anything was added, and it receives a newly
			// constructed Vector3 instead of point.
			base.Draw(graphics, viewMap, new Vector3());
		}

		/// <summary>
		/// Every item goes through the as cast, so items that are not Triangle3List arrive as null
		/// and DrawPlane2D skips them; any exception ends the pass and is only logged at debug
		/// level.
		/// </summary>
		private void DrawPlanes2D()
		{
			try
			{
				IEnumerator enumerator = this.theObjects.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						Triangle3List triList = enumerator.Current as Triangle3List;
						this.DrawPlane2D(triList);
					}
				}
				finally
				{
					IDisposable disposable = enumerator as IDisposable;
					bool flag = disposable != null;
					if (flag)
					{
						disposable.Dispose();
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, A.SL.L(215701), ex, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Outlines each usable triangle of the list as a three-point Poly3. A triangle is skipped
		/// when p1 or p2 compares equal to the zero vector or when p2 equals p3, so unset or
		/// degenerate entries add no outline. A null list draws nothing.
		/// </summary>
		private void DrawPlane2D(Triangle3List triList)
		{
			try
			{
				bool flag = triList != null;
				if (flag)
				{
					ITriangle3Enumerator enumerator = triList.GetEnumerator();
					try
					{
						while (enumerator.MoveNext())
						{
							Triangle3 triangle = enumerator.Current;
							bool flag3 = triangle.p1 != new Vector3(0.0, 0.0, 0.0);
							if (flag3)
							{
								bool flag4 = triangle.p2 != new Vector3(0.0, 0.0, 0.0);
								if (flag4)
								{
									bool flag5 = triangle.p2 != triangle.p3;
									if (flag5)
									{
										Poly3 poly = new Poly3();
										int index = poly.Points.Add(triangle.p1);
										int index2 = poly.Points.Add(triangle.p2);
										int index3 = poly.Points.Add(triangle.p3);
										this.Lines3DAddPoly(poly);
									}
								}
							}
						}
					}
					finally
					{
						IDisposable disposable = enumerator as IDisposable;
						bool flag6 = disposable != null;
						if (flag6)
						{
							disposable.Dispose();
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, A.SL.L(215724), ex, LoggingType.Debug);
			}
		}

		/// <summary>
		/// For each RayXYZ in theObjects, adds its axis line in blue and, when the ray's Tag is a
		/// beam, an outline of a box fitted along the ray. The unit box faces are computed on the
		/// first tagged ray and reused for the rest of the pass.
		/// </summary>
		private void DrawSystemAxis2D()
		{
			Poly3ExList poly3ExList = null;
			this.lineColor = Color.Blue;
			IEnumerator enumerator = this.theObjects.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					RayXYZ rayXYZ = enumerator.Current as RayXYZ;
					bool flag = rayXYZ != null;
					if (flag)
					{
						AECNcNodeElement beam = rayXYZ.Tag as AECNcNodeElement;
						bool flag2 = beam != null;
						if (flag2)
						{
							bool flag3 = poly3ExList == null;
							if (flag3)
							{
								poly3ExList = (this.unitBox.Clone() as CySolid.Solid).FacesPolys();
							}
							bool flag4 = false;
							Matrix34 matrix = null;
							Vector3 vector = null;
							// flag4 only serves the ref parameter of GetBoxParameter; the arrow
							// direction is not used here. A false result breaks out of the loop
							// over theObjects, so no later ray gets its box or its axis line.
							bool flag5 = !beam.GetBoxParameter(out matrix, out vector, beam.Bough.Tag as Vector3, ref flag4);
							if (flag5)
							{
								break;
							}
							// GetLambdaPlumb is given the ray and the origin of the beam's box
							// matrix; its result becomes the x shift of the box below.
							double lambdaPlumb = RayXYZ.GetLambdaPlumb(rayXYZ, matrix.Origin);
							// The box length is replaced by the length of the ray direction, so
							// the box follows the axis rather than the beam's own length.
							vector.x = rayXYZ.Dir.Length;
							// Example: a ray with direction length 4 and a box section of 0.2 by
							// 0.3 gives a scaling of (4, 0.2, 0.3) and a translation of
							// (-lambdaPlumb, -0.1, -0.15), which centres the section on the local
							// x axis before the beam matrix applies.
							Matrix34 matrix2 = Matrix34.Scaling(vector.x, vector.y, vector.z) * Matrix34.Translation(-lambdaPlumb, -0.5 * vector.y, -0.5 * vector.z) * matrix;
							IPoly3ExEnumerator enumerator2 = poly3ExList.GetEnumerator();
							try
							{
								while (enumerator2.MoveNext())
								{
									IPoly3Enumerator enumerator3 = enumerator2.Current.Contours.GetEnumerator();
									try
									{
										while (enumerator3.MoveNext())
										{
											Poly3 current = enumerator3.Current;
											Poly3 poly = new Poly3();
											System.Collections.Generic.IEnumerator<Vector3> enumerator4 = current.Points.GetEnumerator();
											try
											{
												while (enumerator4.MoveNext())
												{
													Vector3 v = enumerator4.Current;
													poly.Points.Add(matrix2.MultPoint(v));
												}
											}
											finally
											{
												IDisposable disposable = enumerator4 as IDisposable;
												bool flag6 = disposable != null;
												if (flag6)
												{
													disposable.Dispose();
												}
											}
											this.Lines3DAddPoly(poly);
										}
									}
									finally
									{
										IDisposable disposable2 = enumerator3 as IDisposable;
										bool flag7 = disposable2 != null;
										if (flag7)
										{
											disposable2.Dispose();
										}
									}
								}
							}
							finally
							{
								IDisposable disposable3 = enumerator2 as IDisposable;
								bool flag8 = disposable3 != null;
								if (flag8)
								{
									disposable3.Dispose();
								}
							}
						}
						// The axis line is added for every RayXYZ, whether or not its Tag is a
						// beam, and after the box when there is one.
						this.Lines3DAddLine(new Line3(rayXYZ.Org, rayXYZ.End));
					}
				}
			}
			finally
			{
				IDisposable disposable4 = enumerator as IDisposable;
				bool flag9 = disposable4 != null;
				if (flag9)
				{
					disposable4.Dispose();
				}
			}
		}

		/// <summary>
		/// Marks every Vector3 item with a four-point polyline whose corners lie 0.05 off the node
		/// on all three axes. Example: node (1, 2, 3) gives (0.95, 1.95, 2.95), (1.05, 1.95, 2.95),
		/// (1.05, 2.05, 3.05) and (0.95, 2.05, 3.05). DrawSystemNodes3D, by contrast, marks only
		/// the first node.
		/// </summary>
		private void DrawSystemNodes2D()
		{
			double num = 0.05;
			this.lineColor = Color.Red;
			IEnumerator enumerator = this.theObjects.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					Vector3 vector = enumerator.Current as Vector3;
					bool flag = vector != null;
					if (flag)
					{
						Poly3 poly = new Poly3();
						int index = poly.Points.Add(new Vector3(vector.x - num, vector.y - num, vector.z - num));
						int index2 = poly.Points.Add(new Vector3(vector.x + num, vector.y - num, vector.z - num));
						int index3 = poly.Points.Add(new Vector3(vector.x + num, vector.y + num, vector.z + num));
						int index4 = poly.Points.Add(new Vector3(vector.x - num, vector.y + num, vector.z + num));
						this.Lines3DAddPoly(poly);
					}
				}
			}
			finally
			{
				IDisposable disposable = enumerator as IDisposable;
				bool flag2 = disposable != null;
				if (flag2)
				{
					disposable.Dispose();
				}
			}
		}

		/// <summary>
		/// Adds every Line3 item in red; DrawLines3D draws only the first one it finds.
		/// </summary>
		private void DrawLines2D()
		{
			this.lineColor = Color.Red;
			IEnumerator enumerator = this.theObjects.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					Line3 line = enumerator.Current as Line3;
					bool flag = line != null;
					if (flag)
					{
						this.Lines3DAddLine(line);
					}
				}
			}
			finally
			{
				IDisposable disposable = enumerator as IDisposable;
				bool flag2 = disposable != null;
				if (flag2)
				{
					disposable.Dispose();
				}
			}
		}

		/// <summary>
		/// Outlines one beam's box from the shared unit box faces, then optionally its end arrow
		/// and its attached plane. If GetBoxParameter returns false, nothing is drawn. flag starts
		/// false, is passed by ref, and its value after the call selects the forward or backward
		/// arrow.
		/// </summary>
		private void DrawBeamBox2D(AECNcNodeElement beam, Poly3ExList faces, bool isTarget)
		{
			bool flag = false;
			Matrix34 matrix = null;
			Vector3 vector = null;
			bool flag2 = !beam.GetBoxParameter(out matrix, out vector, beam.Bough.Tag as Vector3, ref flag);
			if (!flag2)
			{
				// Scales the unit box to the beam's length, width and height, shifts it by half of
				// the width and height so y and z are centred, and places it with the beam matrix.
				// Unlike DrawBoxes3D, no margin is added, so the 2D outline keeps the exact box
				// size.
				Matrix34 matrix2 = Matrix34.Scaling(vector.x, vector.y, vector.z) * Matrix34.Translation(0.0, -0.5 * vector.y, -0.5 * vector.z) * matrix;
				// isTarget comes from DrawBoxes2D; in both branches every point of every face
				// contour is transformed and each contour becomes one Poly3.
				bool flag3 = isTarget;
				if (flag3)
				{
					IPoly3ExEnumerator enumerator = faces.GetEnumerator();
					try
					{
						while (enumerator.MoveNext())
						{
							IPoly3Enumerator enumerator2 = enumerator.Current.Contours.GetEnumerator();
							try
							{
								while (enumerator2.MoveNext())
								{
									Poly3 current = enumerator2.Current;
									Poly3 poly = new Poly3();
									System.Collections.Generic.IEnumerator<Vector3> enumerator3 = current.Points.GetEnumerator();
									try
									{
										while (enumerator3.MoveNext())
										{
											Vector3 v = enumerator3.Current;
											poly.Points.Add(matrix2.MultPoint(v));
										}
									}
									finally
									{
										IDisposable disposable = enumerator3 as IDisposable;
										bool flag4 = disposable != null;
										if (flag4)
										{
											disposable.Dispose();
										}
									}
									this.Lines3DAddPoly(poly);
								}
							}
							finally
							{
								IDisposable disposable2 = enumerator2 as IDisposable;
								bool flag5 = disposable2 != null;
								if (flag5)
								{
									disposable2.Dispose();
								}
							}
						}
					}
					finally
					{
						IDisposable disposable3 = enumerator as IDisposable;
						bool flag6 = disposable3 != null;
						if (flag6)
						{
							disposable3.Dispose();
						}
					}
				}
				else
				{
					IPoly3ExEnumerator enumerator4 = faces.GetEnumerator();
					try
					{
						while (enumerator4.MoveNext())
						{
							IPoly3Enumerator enumerator5 = enumerator4.Current.Contours.GetEnumerator();
							try
							{
								while (enumerator5.MoveNext())
								{
									Poly3 current2 = enumerator5.Current;
									Poly3 poly2 = new Poly3();
									System.Collections.Generic.IEnumerator<Vector3> enumerator6 = current2.Points.GetEnumerator();
									try
									{
										while (enumerator6.MoveNext())
										{
											Vector3 v2 = enumerator6.Current;
											int index = poly2.Points.Add(matrix2.MultPoint(v2));
										}
									}
									finally
									{
										IDisposable disposable4 = enumerator6 as IDisposable;
										bool flag7 = disposable4 != null;
										if (flag7)
										{
											disposable4.Dispose();
										}
									}
									this.Lines3DAddPoly(poly2);
								}
							}
							finally
							{
								IDisposable disposable5 = enumerator5 as IDisposable;
								bool flag8 = disposable5 != null;
								if (flag8)
								{
									disposable5.Dispose();
								}
							}
						}
					}
					finally
					{
						IDisposable disposable6 = enumerator4 as IDisposable;
						bool flag9 = disposable6 != null;
						if (flag9)
						{
							disposable6.Dispose();
						}
					}
				}
				bool flag10 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.boxArrow);
				if (flag10)
				{
					// A margin of 0.01 is added to the arrow's width and height so that it sits
					// just outside the box faces. The arrow is always a quarter unit long,
					// whatever the beam length.
					double num = 0.01;
					Vector3 v3 = new Vector3(vector.x, vector.y + num, vector.z + num);
					bool flag11 = flag;
					if (flag11)
					{
						// Forward arrow at the box start, spanning x 0 to 0.25, with an extra z
						// shift of 0.5 times (0.02 + 0.01) = 0.015. Example: a box height of 0.2
						// becomes 0.21, and the z shift is -0.105 - 0.015 = -0.12.
						matrix2 = Matrix34.Scaling(0.25, v3.y, v3.z) * Matrix34.Translation(0.0, -0.5 * v3.y, -0.5 * v3.z - 0.5 * (0.02 + num)) * matrix;
						ITriangle3Enumerator enumerator7 = this.forwardArrow.GetEnumerator();
						try
						{
							while (enumerator7.MoveNext())
							{
								Triangle3 triangle = enumerator7.Current;
								Triangle3 triangle2 = new Triangle3(matrix2.MultPoint(triangle.p1), matrix2.MultPoint(triangle.p2), matrix2.MultPoint(triangle.p3));
								Poly3 poly3 = new Poly3();
								poly3.Points.Add(triangle2.p1);
								int index2 = poly3.Points.Add(triangle2.p2);
								int index3 = poly3.Points.Add(triangle2.p3);
								this.Lines3DAddPoly(poly3);
							}
						}
						finally
						{
							IDisposable disposable7 = enumerator7 as IDisposable;
							bool flag12 = disposable7 != null;
							if (flag12)
							{
								disposable7.Dispose();
							}
						}
					}
					else
					{
						v3 = new Vector3(vector.x, vector.y + num, vector.z + num);
						// Backward arrow placed 0.02 short of the box end. Example: a box length
						// of 3 gives an x translation of 2.98, and because the mesh spans x -1 to
						// 0 scaled by 0.25, the arrow covers 2.73 to 2.98.
						matrix2 = Matrix34.Scaling(0.25, v3.y, v3.z) * Matrix34.Translation(vector.x - 0.02, -0.5 * v3.y, -0.5 * v3.z) * matrix;
						ITriangle3Enumerator enumerator8 = this.backwardArrow.GetEnumerator();
						try
						{
							while (enumerator8.MoveNext())
							{
								Triangle3 triangle3 = enumerator8.Current;
								Triangle3 triangle4 = new Triangle3(matrix2.MultPoint(triangle3.p1), matrix2.MultPoint(triangle3.p2), matrix2.MultPoint(triangle3.p3));
								Poly3 poly4 = new Poly3();
								poly4.Points.Add(triangle4.p1);
								poly4.Points.Add(triangle4.p2);
								int index4 = poly4.Points.Add(triangle4.p3);
								this.Lines3DAddPoly(poly4);
							}
						}
						finally
						{
							IDisposable disposable8 = enumerator8 as IDisposable;
							bool flag13 = disposable8 != null;
							if (flag13)
							{
								disposable8.Dispose();
							}
						}
					}
				}
				bool flag14 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.boxPlane);
				if (flag14)
				{
					// The plane is reached through a chain of tags: the bough's Tag must be a
					// Vector3, that vector's Tag a PlanePN, and that plane's Point.Tag a
					// Triangle3List. Any missing link means no plane is drawn.
					Vector3 vector2 = beam.Bough.Tag as Vector3;
					bool flag15 = vector2 != null;
					if (flag15)
					{
						PlanePN planePN = vector2.Tag as PlanePN;
						bool flag16 = planePN != null;
						if (flag16)
						{
							Triangle3List triList = planePN.Point.Tag as Triangle3List;
							this.DrawPlane2D(triList);
						}
					}
				}
			}
		}

		/// <summary>
		/// Reads the unit box faces once per call and passes them to DrawBeamBox2D for each
		/// beam-like item. Plain beams are used directly; TargetBeam and TransparentBeam are used
		/// through their bough, and any other type is skipped. Only a TargetBeam sets isTarget, so
		/// in 2D transparent beams are drawn like plain ones.
		/// </summary>
		private void DrawBoxes2D()
		{
			this.lineColor = Color.Red;
			Poly3ExList poly3ExList = (this.unitBox.Clone() as CySolid.Solid).FacesPolys();
			IEnumerator enumerator = this.theObjects.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					object obj = enumerator.Current;
					AECNcNodeElement beam = null;
					TargetBeam targetBeam = null;
					bool flag = obj is AECNcNodeElement;
					if (flag)
					{
						beam = (obj as AECNcNodeElement);
					}
					else
					{
						bool flag2 = obj is TargetBeam;
						if (flag2)
						{
							targetBeam = (obj as TargetBeam);
							bool flag3 = targetBeam != null;
							if (flag3)
							{
								beam = targetBeam.bough;
							}
						}
						else
						{
							bool flag4 = !(obj is TransparentBeam);
							if (flag4)
							{
								continue;
							}
							TransparentBeam transparentBeam = obj as TransparentBeam;
							bool flag5 = transparentBeam != null;
							if (flag5)
							{
								beam = transparentBeam.bough;
							}
						}
					}
					bool flag6 = beam != null;
					if (flag6)
					{
						// A wrapper whose bough is null adds nothing.
						this.DrawBeamBox2D(beam, poly3ExList, targetBeam != null);
					}
				}
			}
			finally
			{
				IDisposable disposable = enumerator as IDisposable;
				bool flag7 = disposable != null;
				if (flag7)
				{
					disposable.Dispose();
				}
			}
		}

		/// <summary>
		/// Rebuilds all 3D feedback from theObjects on each call. It first empties the line list
		/// and the five geometry nodes so nothing from the previous call remains, then fills them
		/// according to the flags and adds visuObject to the view. Views that are not ViewMap3D get
		/// nothing; when the tool is not a ToolNestable, the emptied group is still added.
		/// </summary>
		public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
		{
			ViewMap3D viewMap3D = viewMap as ViewMap3D;
			bool flag = viewMap3D == null || this.visuObject == null;
			if (!flag)
			{
				this.visuObject.Lines3D.Clear();
				this.beamNode.ClearGeometry();
				this.planeNode.ClearGeometry();
				this.highlightNode.ClearGeometry();
				this.targetBeamNode.ClearGeometry();
				this.transparentBeamNode.ClearGeometry();
				ToolNestable toolNestable = this.Tool as ToolNestable;
				bool flag2 = toolNestable != null;
				if (flag2)
				{
					bool flag3 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.boxed);
					if (flag3)
					{
						this.DrawBoxes3D(toolNestable);
					}
					bool flag4 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.line);
					if (flag4)
					{
						this.DrawLines3D();
					}
					bool flag5 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.plane);
					if (flag5)
					{
						this.DrawPlanes3D();
						// Corner crosses are drawn on top of the plane surfaces, and only while
						// the tool reports IsCursor.
						bool isCursor = toolNestable.IsCursor;
						if (isCursor)
						{
							this.DrawPlaneCorners3D();
						}
					}
					bool flag6 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.systemAxis);
					if (flag6)
					{
						this.DrawSystemAxis3D();
					}
					bool flag7 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.systemNodes);
					if (flag7)
					{
						this.DrawSystemNodes3D();
					}
					// The hip bird mouth faces go into highlightNode before the surface under the
					// cursor, so an exception in DrawSurfaceUnderCursor3D also wipes them.
					bool flag8 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.hipBirdMouthFree);
					if (flag8)
					{
						this.DrawHipBirdMouth3D();
					}
					bool flag9 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.surfaceUnderCursor);
					if (flag9)
					{
						// The surface highlight is skipped when the tool already reports a plane
						// at point.
						bool flag10 = !toolNestable.IsPlaneExsisting(point);
						if (flag10)
						{
							this.DrawSurfaceUnderCursor3D(toolNestable, point);
						}
					}
				}
				viewMap3D.AddVisuObject(this.visuObject);
			}
		}

		/// <summary>
		/// Fills highlightNode with the triangles that CursorMulti3D.SurfaceUnderCursor returns for
		/// point; a null result draws nothing. As in every node of this class, the texture
		/// coordinates are the vertices' x and y. On an exception the whole node is cleared, which
		/// also removes any hip bird mouth faces added earlier in the same Draw3D call.
		/// </summary>
		private void DrawSurfaceUnderCursor3D(ToolNestable tool, Vector3 point)
		{
			try
			{
				Triangle3List triangle3List = CursorMulti3D.SurfaceUnderCursor(tool, point);
				bool flag = triangle3List == null;
				if (!flag)
				{
					ITriangle3Enumerator enumerator = triangle3List.GetEnumerator();
					try
					{
						while (enumerator.MoveNext())
						{
							Triangle3 triangle = enumerator.Current;
							this.highlightNode.AddVertex(triangle.p1, new Vector2(triangle.p1.x, triangle.p1.y));
							this.highlightNode.AddVertex(triangle.p2, new Vector2(triangle.p2.x, triangle.p2.y));
							this.highlightNode.AddVertex(triangle.p3, new Vector2(triangle.p3.x, triangle.p3.y));
							this.highlightNode.AddFace();
						}
					}
					finally
					{
						IDisposable disposable = enumerator as IDisposable;
						bool flag2 = disposable != null;
						if (flag2)
						{
							disposable.Dispose();
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, A.SL.L(312), ex, LoggingType.Debug);
				this.highlightNode.ClearGeometry();
			}
		}

		/// <summary>
		/// 3D counterpart of DrawSystemAxis2D. For each RayXYZ tagged with a beam, it fills
		/// beamNode with the box solid fitted along the ray and adds white box edges; for every
		/// RayXYZ it adds a red axis line. The unit box faces and their tessellation are built
		/// once, on the first tagged ray.
		/// </summary>
		private void DrawSystemAxis3D()
		{
			try
			{
				Poly3ExList poly3ExList = null;
				Triangle3List triangle3List = null;
				this.lineColor = Color.Blue;
				IEnumerator enumerator = this.theObjects.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						RayXYZ rayXYZ = enumerator.Current as RayXYZ;
						bool flag = rayXYZ != null;
						if (flag)
						{
							AECNcNodeElement beam = rayXYZ.Tag as AECNcNodeElement;
							bool flag2 = beam != null;
							if (flag2)
							{
								bool flag3 = poly3ExList == null;
								if (flag3)
								{
									// The faces are tessellated only here. A face for which
									// Tesselator returns null adds no triangles to the solid but
									// still contributes edges below.
									poly3ExList = (this.unitBox.Clone() as CySolid.Solid).FacesPolys();
									triangle3List = new Triangle3List();
									IPoly3ExEnumerator enumerator2 = poly3ExList.GetEnumerator();
									try
									{
										while (enumerator2.MoveNext())
										{
											Triangle3List triangle3List2 = Tesselator.Tesselate(enumerator2.Current);
											bool flag4 = triangle3List2 != null;
											if (flag4)
											{
												triangle3List.AddRange(triangle3List2);
											}
										}
									}
									finally
									{
										IDisposable disposable = enumerator2 as IDisposable;
										bool flag5 = disposable != null;
										if (flag5)
										{
											disposable.Dispose();
										}
									}
								}
								// flag6 only serves the ref parameter; a false result breaks the
								// loop over theObjects, so later rays get neither a box nor an
								// axis line.
								bool flag6 = false;
								Matrix34 matrix = null;
								Vector3 vector = null;
								bool flag7 = !beam.GetBoxParameter(out matrix, out vector, beam.Bough.Tag as Vector3, ref flag6);
								if (flag7)
								{
									break;
								}
								double lambdaPlumb = RayXYZ.GetLambdaPlumb(rayXYZ, matrix.Origin);
								vector.x = rayXYZ.Dir.Length;
								// Same fit as in DrawSystemAxis2D: local x is stretched to the
								// length of the ray direction and shifted by -lambdaPlumb, while y
								// and z are centred by half the section.
								Matrix34 matrix2 = Matrix34.Scaling(vector.x, vector.y, vector.z) * Matrix34.Translation(-lambdaPlumb, -0.5 * vector.y, -0.5 * vector.z) * matrix;
								ITriangle3Enumerator enumerator3 = triangle3List.GetEnumerator();
								try
								{
									while (enumerator3.MoveNext())
									{
										Triangle3 triangle = enumerator3.Current;
										Triangle3 triangle2 = new Triangle3(matrix2.MultPoint(triangle.p1), matrix2.MultPoint(triangle.p2), matrix2.MultPoint(triangle.p3));
										this.beamNode.AddVertex(triangle2.p1, new Vector2(triangle2.p1.x, triangle2.p1.y));
										this.beamNode.AddVertex(triangle2.p2, new Vector2(triangle2.p2.x, triangle2.p2.y));
										this.beamNode.AddVertex(triangle2.p3, new Vector2(triangle2.p3.x, triangle2.p3.y));
										this.beamNode.AddFace();
									}
								}
								finally
								{
									IDisposable disposable2 = enumerator3 as IDisposable;
									bool flag8 = disposable2 != null;
									if (flag8)
									{
										disposable2.Dispose();
									}
								}
								Color4 lineColor = new Color4(1.0, 1.0, 1.0);
								IPoly3ExEnumerator enumerator4 = poly3ExList.GetEnumerator();
								try
								{
									while (enumerator4.MoveNext())
									{
										IPoly3Enumerator enumerator5 = enumerator4.Current.Contours.GetEnumerator();
										try
										{
											while (enumerator5.MoveNext())
											{
												Poly3 current = enumerator5.Current;
												// Edges join consecutive contour points only, giving
												// Count - 1 segments per contour and none from the
												// last point back to the first; a contour of 5
												// points yields 4 edges.
												for (int i = 0; i < current.Points.Count - 1; i++)
												{
													ColoredLine3 coloredLine = new ColoredLine3();
													coloredLine.Line.p1.CopyValuesFrom(matrix2.MultPoint(current.Points[i]));
													coloredLine.Line.p2.CopyValuesFrom(matrix2.MultPoint(current.Points[i + 1]));
													coloredLine.Color = lineColor;
													coloredLine.Endless = false;
													coloredLine.ParentNode = this.visuObject;
													this.visuObject.Lines3D.Add(coloredLine);
												}
											}
										}
										finally
										{
											IDisposable disposable3 = enumerator5 as IDisposable;
											bool flag9 = disposable3 != null;
											if (flag9)
											{
												disposable3.Dispose();
											}
										}
									}
								}
								finally
								{
									IDisposable disposable4 = enumerator4 as IDisposable;
									bool flag10 = disposable4 != null;
									if (flag10)
									{
										disposable4.Dispose();
									}
								}
							}
							ColoredLine3 coloredLine2 = new ColoredLine3();
							// Added for each RayXYZ, tagged or not, after its box if it has one.
							Color4 color = new Color4(255.0, 0.0, 0.0);
							coloredLine2.Color = color;
							coloredLine2.Line.p1.CopyValuesFrom(rayXYZ.Org);
							coloredLine2.Line.p2.CopyValuesFrom(rayXYZ.End);
							coloredLine2.Endless = false;
							coloredLine2.ParentNode = this.visuObject;
							int index = this.visuObject.Lines3D.Add(coloredLine2);
						}
					}
				}
				finally
				{
					IDisposable disposable5 = enumerator as IDisposable;
					bool flag11 = disposable5 != null;
					if (flag11)
					{
						disposable5.Dispose();
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, A.SL.L(215761), ex, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Marks only the first Vector3 in theObjects with a red cross, then stops; further nodes
		/// are not drawn in 3D.
		/// </summary>
		private void DrawSystemNodes3D()
		{
			IEnumerator enumerator = this.theObjects.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					Vector3 node = enumerator.Current as Vector3;
					bool flag = node != null;
					if (flag)
					{
						this.DrawCross3D(node, new Color4(1.0, 0.0, 0.0));
						break;
					}
				}
			}
			finally
			{
				IDisposable disposable = enumerator as IDisposable;
				bool flag2 = disposable != null;
				if (flag2)
				{
					disposable.Dispose();
				}
			}
		}

		/// <summary>
		/// Returns the first three PlanePN items in list order. The loop stops as soon as the third
		/// is added, so extra planes in theObjects are ignored, and with fewer than three the list
		/// is just shorter.
		/// </summary>
		private List<PlanePN> GetHipBirdMouthPlanes()
		{
			List<PlanePN> list = new List<PlanePN>();
			IEnumerator enumerator = this.theObjects.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					PlanePN planePN = enumerator.Current as PlanePN;
					bool flag = planePN != null;
					if (flag)
					{
						list.Add(planePN);
						bool flag2 = list.Count > 2;
						if (flag2)
						{
							break;
						}
					}
				}
			}
			finally
			{
				IDisposable disposable = enumerator as IDisposable;
				bool flag3 = disposable != null;
				if (flag3)
				{
					disposable.Dispose();
				}
			}
			return list;
		}

		/// <summary>
		/// Marks the corner where three planes meet with three small green triangles. Planes one
		/// and two meet in one line, planes two and three in another, and the corner is where the
		/// first line crosses the third plane. With fewer than three PlanePN items nothing is
		/// drawn, and any exception from the geometry is logged at debug level.
		/// </summary>
		private void DrawHipBirdMouth3D()
		{
			try
			{
				List<PlanePN> list = this.GetHipBirdMouthPlanes();
				bool flag = list.Count < 3;
				if (!flag)
				{
					PlanePN planePN = list[0];
					PlanePN planePN2 = list[1];
					PlanePN planePN3 = list[2];
					RayXYZ interRay = RayXYZ.GetInterRay(planePN, planePN2);
					RayXYZ interRay2 = RayXYZ.GetInterRay(planePN2, planePN3);
					Vector3 vector = interRay.InterSection(planePN3);
					Vector3 vector2 = Vector3.Normalize(interRay.Dir);
					Vector3 vector3 = Vector3.Normalize(interRay2.Dir);
					// Each edge direction is flipped to point away from the normal of the plane it
					// does not lie in. Example: direction (0, 0, 1) against a third-plane normal
					// of (0, 0, 1) has a dot product of 1 > 0, so it becomes (0, 0, -1).
					bool flag2 = Vector3.DotProduct(vector2, planePN3.Normal) > 0.0;
					if (flag2)
					{
						vector2 *= -1.0;
					}
					bool flag3 = Vector3.DotProduct(vector3, planePN.Normal) > 0.0;
					if (flag3)
					{
						vector3 *= -1.0;
					}
					// The third edge runs along the cross product of the first two and is flipped
					// against the second plane's normal, so the three edges span the corner.
					Vector3 vector4 = Vector3.CrossProduct(vector2, vector3);
					bool flag4 = Vector3.DotProduct(vector4, planePN2.Normal) > 0.0;
					if (flag4)
					{
						vector4 *= -1.0;
					}
					// The edge ends lie 0.1 from the corner; every triangle starts at the corner
					// and joins two of these ends.
					Vector3 vector5 = vector + vector2 * 0.1;
					Vector3 vector6 = vector + vector3 * 0.1;
					Vector3 vector7 = vector + vector4 * 0.1;
					Triangle3List triangle3List = new Triangle3List();
					triangle3List.Add(new Triangle3(vector, vector7, vector5));
					int index = triangle3List.Add(new Triangle3(vector, vector5, vector6));
					int index2 = triangle3List.Add(new Triangle3(vector, vector6, vector7));
					ITriangle3Enumerator enumerator = triangle3List.GetEnumerator();
					try
					{
						while (enumerator.MoveNext())
						{
							Triangle3 triangle = enumerator.Current;
							// Each triangle is moved by 0.002 times its Normal before drawing, so
							// it lies slightly off the position that was computed for it.
							Vector3 vector8 = triangle.Normal * 0.002;
							triangle.p1 += vector8;
							triangle.p2 += vector8;
							triangle.p3 += vector8;
							this.highlightNode.AddVertex(triangle.p1, new Vector2(triangle.p1.x, triangle.p1.y));
							this.highlightNode.AddVertex(triangle.p2, new Vector2(triangle.p2.x, triangle.p2.y));
							this.highlightNode.AddVertex(triangle.p3, new Vector2(triangle.p3.x, triangle.p3.y));
							this.highlightNode.AddFace();
							// Outlines the triangle with its three edges, p1 to p2, p2 to p3 and
							// p3 to p1, as green lines.
							for (int i = 0; i < 3; i++)
							{
								ColoredLine3 coloredLine = new ColoredLine3();
								bool flag5 = i == 0;
								if (flag5)
								{
									coloredLine.Line.p1.CopyValuesFrom(triangle.p1);
									coloredLine.Line.p2.CopyValuesFrom(triangle.p2);
								}
								bool flag6 = i == 1;
								if (flag6)
								{
									coloredLine.Line.p1.CopyValuesFrom(triangle.p2);
									coloredLine.Line.p2.CopyValuesFrom(triangle.p3);
								}
								bool flag7 = i == 2;
								if (flag7)
								{
									coloredLine.Line.p1.CopyValuesFrom(triangle.p3);
									coloredLine.Line.p2.CopyValuesFrom(triangle.p1);
								}
								Color4 color = new Color4(0.0, 255.0, 0.0);
								coloredLine.Color = color;
								coloredLine.Endless = false;
								coloredLine.ParentNode = this.visuObject;
								int index3 = this.visuObject.Lines3D.Add(coloredLine);
							}
						}
					}
					finally
					{
						IDisposable disposable = enumerator as IDisposable;
						bool flag8 = disposable != null;
						if (flag8)
						{
							disposable.Dispose();
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, A.SL.L(215794), ex, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Draws only the first Line3 in theObjects as a red line, optionally with crosses at both
		/// ends; later lines are not drawn in 3D.
		/// </summary>
		private void DrawLines3D()
		{
			IEnumerator enumerator = this.theObjects.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					Line3 line = enumerator.Current as Line3;
					bool flag = line != null;
					if (flag)
					{
						ColoredLine3 coloredLine = new ColoredLine3();
						Color4 color = new Color4(255.0, 0.0, 0.0);
						coloredLine.Color = color;
						coloredLine.Line.p1.CopyValuesFrom(line.p1);
						coloredLine.Line.p2.CopyValuesFrom(line.p2);
						coloredLine.Endless = false;
						coloredLine.ParentNode = this.visuObject;
						int index = this.visuObject.Lines3D.Add(coloredLine);
						// Without the cross flag the loop stops right after the line; with it,
						// both ends get a cross and the loop stops anyway.
						bool flag2 = !FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.cross);
						if (flag2)
						{
							break;
						}
						this.DrawCross3D(line.p1, new Color4(1.0, 0.0, 0.0));
						this.DrawCross3D(line.p2, new Color4(1.0, 0.0, 0.0));
						break;
					}
				}
			}
			finally
			{
				IDisposable disposable = enumerator as IDisposable;
				bool flag3 = disposable != null;
				if (flag3)
				{
					disposable.Dispose();
				}
			}
		}

		/// <summary>
		/// Fills the three beam nodes with enlarged box solids, adds white box edges, and
		/// optionally adds end arrows and attached planes to planeNode. The unit box is tessellated
		/// once per call. Each box goes into the node for its kind: TargetBeam into targetBeamNode,
		/// TransparentBeam into transparentBeamNode, anything else into beamNode. Any exception
		/// stops the pass and is logged at debug level.
		/// </summary>
		private void DrawBoxes3D(ToolNestable tool)
		{
			try
			{
				Poly3ExList poly3ExList = (this.unitBox.Clone() as CySolid.Solid).FacesPolys();
				Triangle3List triangle3List = new Triangle3List();
				IPoly3ExEnumerator enumerator = poly3ExList.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						Triangle3List triangle3List2 = Tesselator.Tesselate(enumerator.Current);
						bool flag = triangle3List2 != null;
						if (flag)
						{
							triangle3List.AddRange(triangle3List2);
						}
					}
				}
				finally
				{
					IDisposable disposable = enumerator as IDisposable;
					bool flag2 = disposable != null;
					if (flag2)
					{
						disposable.Dispose();
					}
				}
				Matrix34 matrix = null;
				Vector3 vector = null;
				// flag3 is declared once, outside the loop, and passed by ref, so each
				// GetBoxParameter call starts from the value the previous beam's call left.
				bool flag3 = false;
				// A margin of 0.02 is added to every box dimension. It is reset at the top of each
				// iteration because a transparent beam sets it to 0.
				double num = 0.02;
				IEnumerator enumerator2 = this.theObjects.GetEnumerator();
				try
				{
					while (enumerator2.MoveNext())
					{
						object obj = enumerator2.Current;
						AECNcNodeElement beam = null;
						TargetBeam targetBeam = null;
						TransparentBeam transparentBeam = null;
						num = 0.02;
						bool flag4 = obj is AECNcNodeElement;
						if (flag4)
						{
							beam = (obj as AECNcNodeElement);
						}
						else
						{
							bool flag5 = obj is TargetBeam;
							if (flag5)
							{
								targetBeam = (obj as TargetBeam);
								bool flag6 = targetBeam != null;
								if (flag6)
								{
									beam = targetBeam.bough;
								}
							}
							else
							{
								bool flag7 = !(obj is TransparentBeam);
								if (flag7)
								{
									continue;
								}
								transparentBeam = obj as TransparentBeam;
								bool flag8 = transparentBeam != null;
								if (flag8)
								{
									beam = transparentBeam.bough;
									// A transparent beam is drawn with the margin set to 0. The
									// margin is restored for the next object in the list.
									num = 0.0;
								}
							}
						}
						bool flag9 = beam != null;
						if (flag9)
						{
							// A beam whose box parameters cannot be found is skipped and the loop
							// goes on to the next item, unlike in the system axis routines.
							bool flag10 = beam.GetBoxParameter(out matrix, out vector, beam.Bough.Tag as Vector3, ref flag3);
							if (flag10)
							{
								// Example: box size (3, 0.2, 0.1) with the 0.02 margin becomes
								// (3.02, 0.22, 0.12) and is moved back 0.01 along x, half the
								// margin, while y and z are centred as before.
								vector.x += num;
								vector.y += num;
								vector.z += num;
								Matrix34 matrix2 = Matrix34.Scaling(vector.x, vector.y, vector.z) * Matrix34.Translation(-0.5 * num, -0.5 * vector.y, -0.5 * vector.z) * matrix;
								// The branch decides only which node receives the solid; the edges
								// and arrows below are the same for every kind.
								bool flag11 = targetBeam != null;
								if (flag11)
								{
									ITriangle3Enumerator enumerator3 = triangle3List.GetEnumerator();
									try
									{
										while (enumerator3.MoveNext())
										{
											Triangle3 triangle = enumerator3.Current;
											Triangle3 triangle2 = new Triangle3(matrix2.MultPoint(triangle.p1), matrix2.MultPoint(triangle.p2), matrix2.MultPoint(triangle.p3));
											this.targetBeamNode.AddVertex(triangle2.p1, new Vector2(triangle2.p1.x, triangle2.p1.y));
											this.targetBeamNode.AddVertex(triangle2.p2, new Vector2(triangle2.p2.x, triangle2.p2.y));
											this.targetBeamNode.AddVertex(triangle2.p3, new Vector2(triangle2.p3.x, triangle2.p3.y));
											this.targetBeamNode.AddFace();
										}
									}
									finally
									{
										IDisposable disposable2 = enumerator3 as IDisposable;
										bool flag12 = disposable2 != null;
										if (flag12)
										{
											disposable2.Dispose();
										}
									}
								}
								else
								{
									bool flag13 = transparentBeam != null;
									if (flag13)
									{
										ITriangle3Enumerator enumerator4 = triangle3List.GetEnumerator();
										try
										{
											while (enumerator4.MoveNext())
											{
												Triangle3 triangle3 = enumerator4.Current;
												Triangle3 triangle4 = new Triangle3(matrix2.MultPoint(triangle3.p1), matrix2.MultPoint(triangle3.p2), matrix2.MultPoint(triangle3.p3));
												this.transparentBeamNode.AddVertex(triangle4.p1, new Vector2(triangle4.p1.x, triangle4.p1.y));
												this.transparentBeamNode.AddVertex(triangle4.p2, new Vector2(triangle4.p2.x, triangle4.p2.y));
												this.transparentBeamNode.AddVertex(triangle4.p3, new Vector2(triangle4.p3.x, triangle4.p3.y));
												this.transparentBeamNode.AddFace();
											}
										}
										finally
										{
											IDisposable disposable3 = enumerator4 as IDisposable;
											bool flag14 = disposable3 != null;
											if (flag14)
											{
												disposable3.Dispose();
											}
										}
									}
									else
									{
										ITriangle3Enumerator enumerator5 = triangle3List.GetEnumerator();
										try
										{
											while (enumerator5.MoveNext())
											{
												Triangle3 triangle5 = enumerator5.Current;
												Triangle3 triangle6 = new Triangle3(matrix2.MultPoint(triangle5.p1), matrix2.MultPoint(triangle5.p2), matrix2.MultPoint(triangle5.p3));
												this.beamNode.AddVertex(triangle6.p1, new Vector2(triangle6.p1.x, triangle6.p1.y));
												this.beamNode.AddVertex(triangle6.p2, new Vector2(triangle6.p2.x, triangle6.p2.y));
												this.beamNode.AddVertex(triangle6.p3, new Vector2(triangle6.p3.x, triangle6.p3.y));
												this.beamNode.AddFace();
											}
										}
										finally
										{
											IDisposable disposable4 = enumerator5 as IDisposable;
											bool flag15 = disposable4 != null;
											if (flag15)
											{
												disposable4.Dispose();
											}
										}
									}
								}
								// White edges are drawn for every kind of beam, using the same
								// consecutive-point rule as DrawSystemAxis3D.
								Color4 lineColor = new Color4(1.0, 1.0, 1.0);
								IPoly3ExEnumerator enumerator6 = poly3ExList.GetEnumerator();
								try
								{
									while (enumerator6.MoveNext())
									{
										IPoly3Enumerator enumerator7 = enumerator6.Current.Contours.GetEnumerator();
										try
										{
											while (enumerator7.MoveNext())
											{
												Poly3 current = enumerator7.Current;
												for (int i = 0; i < current.Points.Count - 1; i++)
												{
													ColoredLine3 coloredLine = new ColoredLine3();
													coloredLine.Line.p1.CopyValuesFrom(matrix2.MultPoint(current.Points[i]));
													coloredLine.Line.p2.CopyValuesFrom(matrix2.MultPoint(current.Points[i + 1]));
													coloredLine.Color = lineColor;
													coloredLine.Endless = false;
													coloredLine.ParentNode = this.visuObject;
													int index = this.visuObject.Lines3D.Add(coloredLine);
												}
											}
										}
										finally
										{
											IDisposable disposable5 = enumerator7 as IDisposable;
											bool flag16 = disposable5 != null;
											if (flag16)
											{
												disposable5.Dispose();
											}
										}
									}
								}
								finally
								{
									IDisposable disposable6 = enumerator6 as IDisposable;
									bool flag17 = disposable6 != null;
									if (flag17)
									{
										disposable6.Dispose();
									}
								}
								bool flag18 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.boxArrow);
								if (flag18)
								{
									// The ref flag from GetBoxParameter selects the forward arrow
									// at the start or the backward arrow at the end; both go into
									// the blue planeNode.
									bool flag19 = flag3;
									if (flag19)
									{
										double num2 = 0.01;
										Vector3 v = new Vector3(vector.x, vector.y + num2, vector.z + num2);
										// Same quarter-unit forward arrow as in 2D, but without
										// the extra z shift and placed on the unenlarged box
										// start.
										matrix2 = Matrix34.Scaling(0.25, v.y, v.z) * Matrix34.Translation(0.0, -0.5 * v.y, -0.5 * v.z) * matrix;
										ITriangle3Enumerator enumerator8 = this.forwardArrow.GetEnumerator();
										try
										{
											while (enumerator8.MoveNext())
											{
												Triangle3 triangle7 = enumerator8.Current;
												Triangle3 triangle8 = new Triangle3(matrix2.MultPoint(triangle7.p1), matrix2.MultPoint(triangle7.p2), matrix2.MultPoint(triangle7.p3));
												this.planeNode.AddVertex(triangle8.p1, new Vector2(triangle8.p1.x, triangle8.p1.y));
												this.planeNode.AddVertex(triangle8.p2, new Vector2(triangle8.p2.x, triangle8.p2.y));
												this.planeNode.AddVertex(triangle8.p3, new Vector2(triangle8.p3.x, triangle8.p3.y));
												this.planeNode.AddFace();
											}
										}
										finally
										{
											IDisposable disposable7 = enumerator8 as IDisposable;
											bool flag20 = disposable7 != null;
											if (flag20)
											{
												disposable7.Dispose();
											}
										}
									}
									else
									{
										double num3 = 0.01;
										Vector3 v2 = new Vector3(vector.x, vector.y + num3, vector.z + num3);
										// Backward arrow at the enlarged length minus the margin.
										// Example: a length of 3 with margin 0.02 gives vector.x =
										// 3.02 and a translation of 3.00; for a transparent beam
										// the margin is 0 and the arrow ends exactly at the box
										// end.
										matrix2 = Matrix34.Scaling(0.25, v2.y, v2.z) * Matrix34.Translation(vector.x - num, -0.5 * v2.y, -0.5 * v2.z) * matrix;
										ITriangle3Enumerator enumerator9 = this.backwardArrow.GetEnumerator();
										try
										{
											while (enumerator9.MoveNext())
											{
												Triangle3 triangle9 = enumerator9.Current;
												Triangle3 triangle10 = new Triangle3(matrix2.MultPoint(triangle9.p1), matrix2.MultPoint(triangle9.p2), matrix2.MultPoint(triangle9.p3));
												this.planeNode.AddVertex(triangle10.p1, new Vector2(triangle10.p1.x, triangle10.p1.y));
												this.planeNode.AddVertex(triangle10.p2, new Vector2(triangle10.p2.x, triangle10.p2.y));
												this.planeNode.AddVertex(triangle10.p3, new Vector2(triangle10.p3.x, triangle10.p3.y));
												this.planeNode.AddFace();
											}
										}
										finally
										{
											IDisposable disposable8 = enumerator9 as IDisposable;
											bool flag21 = disposable8 != null;
											if (flag21)
											{
												disposable8.Dispose();
											}
										}
									}
								}
								bool flag22 = FlagSet.AnyFlagsSet(this.flags, CursorBeamSelectFlags.boxPlane);
								if (flag22)
								{
									// Same tag chain as in DrawBeamBox2D, but the plane is drawn
									// as double-sided geometry through DrawPlane3D.
									Vector3 vector2 = beam.Bough.Tag as Vector3;
									bool flag23 = vector2 != null;
									if (flag23)
									{
										PlanePN planePN = vector2.Tag as PlanePN;
										bool flag24 = planePN != null;
										if (flag24)
										{
											Triangle3List triList = planePN.Point.Tag as Triangle3List;
											this.DrawPlane3D(triList);
										}
									}
								}
							}
						}
					}
				}
				finally
				{
					IDisposable disposable9 = enumerator2 as IDisposable;
					bool flag25 = disposable9 != null;
					if (flag25)
					{
						disposable9.Dispose();
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, A.SL.L(215843), ex, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Adds each usable triangle to planeNode twice, once as given and once with reversed
		/// winding. The skip rule matches DrawPlane2D: p1 or p2 equal to the zero vector, or p2
		/// equal to p3. A null list adds nothing.
		/// </summary>
		private void DrawPlane3D(Triangle3List triList)
		{
			try
			{
				bool flag = triList != null;
				if (flag)
				{
					ITriangle3Enumerator enumerator = triList.GetEnumerator();
					try
					{
						while (enumerator.MoveNext())
						{
							Triangle3 triangle = enumerator.Current;
							bool flag3 = triangle.p1 != new Vector3(0.0, 0.0, 0.0);
							if (flag3)
							{
								bool flag4 = triangle.p2 != new Vector3(0.0, 0.0, 0.0);
								if (flag4)
								{
									bool flag5 = triangle.p2 != triangle.p3;
									if (flag5)
									{
										this.planeNode.AddVertex(triangle.p1, new Vector2(triangle.p1.x, triangle.p1.y));
										this.planeNode.AddVertex(triangle.p2, new Vector2(triangle.p2.x, triangle.p2.y));
										this.planeNode.AddVertex(triangle.p3, new Vector2(triangle.p3.x, triangle.p3.y));
										this.planeNode.AddFace();
										// The clone keeps the swap of p1 and p3 from changing the
										// triangle held in the list; reversing the winding makes
										// the second face point the opposite way, so the plane
										// shows from both sides.
										Triangle3 triangle2 = triangle.Clone() as Triangle3;
										Vector3 p = triangle2.p1;
										triangle2.p1 = triangle2.p3;
										triangle2.p3 = p;
										this.planeNode.AddVertex(triangle2.p1, new Vector2(triangle2.p1.x, triangle2.p1.y));
										this.planeNode.AddVertex(triangle2.p2, new Vector2(triangle2.p2.x, triangle2.p2.y));
										this.planeNode.AddVertex(triangle2.p3, new Vector2(triangle2.p3.x, triangle2.p3.y));
										this.planeNode.AddFace();
									}
								}
							}
						}
					}
					finally
					{
						IDisposable disposable = enumerator as IDisposable;
						bool flag6 = disposable != null;
						if (flag6)
						{
							disposable.Dispose();
						}
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, A.SL.L(215866), ex, LoggingType.Debug);
				// Clearing empties all of planeNode, including arrows and planes added earlier in
				// the same Draw3D call.
				this.planeNode.ClearGeometry();
			}
		}

		/// <summary>
		/// Passes every item to DrawPlane3D through an as cast, so items that are not triangle
		/// lists arrive as null and are ignored. Exceptions inside DrawPlane3D are caught there, so
		/// this handler sees only failures of the walk itself.
		/// </summary>
		private void DrawPlanes3D()
		{
			try
			{
				IEnumerator enumerator = this.theObjects.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						Triangle3List triList = enumerator.Current as Triangle3List;
						this.DrawPlane3D(triList);
					}
				}
				finally
				{
					IDisposable disposable = enumerator as IDisposable;
					bool flag = disposable != null;
					if (flag)
					{
						disposable.Dispose();
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, A.SL.L(215903), ex, LoggingType.Debug);
				this.planeNode.ClearGeometry();
			}
		}

		/// <summary>
		/// Adds three axis-aligned red-by-default segments, each 0.2 long and centred on point; a
		/// null point draws nothing. Example: point (1, 1, 1) gives x from 0.9 to 1.1, y from 0.9
		/// to 1.1 and z from 0.9 to 1.1.
		/// </summary>
		private void DrawCross3D(Vector3 point, Color4 color)
		{
			bool flag = point == null;
			if (!flag)
			{
				ColoredLine3 coloredLine = new ColoredLine3();
				coloredLine.Color = color;
				coloredLine.Line.p1.CopyValuesFrom(point);
				coloredLine.Line.p1.x -= 0.1;
				coloredLine.Line.p2.CopyValuesFrom(point);
				coloredLine.Line.p2.x += 0.1;
				coloredLine.Endless = false;
				coloredLine.ParentNode = this.visuObject;
				this.visuObject.Lines3D.Add(coloredLine);
				coloredLine = new ColoredLine3();
				coloredLine.Color = color;
				coloredLine.Line.p1.CopyValuesFrom(point);
				coloredLine.Line.p1.y -= 0.1;
				coloredLine.Line.p2.CopyValuesFrom(point);
				coloredLine.Line.p2.y += 0.1;
				coloredLine.Endless = false;
				coloredLine.ParentNode = this.visuObject;
				this.visuObject.Lines3D.Add(coloredLine);
				coloredLine = new ColoredLine3();
				coloredLine.Color = color;
				coloredLine.Line.p1.CopyValuesFrom(point);
				coloredLine.Line.p1.z -= 0.1;
				coloredLine.Line.p2.CopyValuesFrom(point);
				coloredLine.Line.p2.z += 0.1;
				coloredLine.Endless = false;
				coloredLine.ParentNode = this.visuObject;
				int index = this.visuObject.Lines3D.Add(coloredLine);
			}
		}

		/// <summary>
		/// Puts a cross on each corner of every triangle list in theObjects, as an aid shown while
		/// the tool is the cursor.
		/// </summary>
		private void DrawPlaneCorners3D()
		{
			IEnumerator enumerator = this.theObjects.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					Triangle3List triangle3List = enumerator.Current as Triangle3List;
					bool flag = triangle3List != null;
					if (flag)
					{
						ITriangle3Enumerator enumerator2 = triangle3List.GetEnumerator();
						try
						{
							while (enumerator2.MoveNext())
							{
								Triangle3 triangle = enumerator2.Current;
								// Only triangles with a null Tag get corner crosses, and corners
								// equal to the zero vector are skipped. A vertex shared by several
								// triangles gets one cross per triangle.
								bool flag2 = triangle.Tag == null;
								if (flag2)
								{
									Vector3 vector = new Vector3(0.0, 0.0, 0.0);
									bool flag3 = triangle.p1 != vector;
									if (flag3)
									{
										this.DrawCross3D(triangle.p1, new Color4(1.0, 0.0, 0.0));
									}
									bool flag4 = triangle.p2 != vector;
									if (flag4)
									{
										this.DrawCross3D(triangle.p2, new Color4(1.0, 0.0, 0.0));
									}
									bool flag5 = triangle.p3 != vector;
									if (flag5)
									{
										this.DrawCross3D(triangle.p3, new Color4(1.0, 0.0, 0.0));
									}
								}
							}
						}
						finally
						{
							IDisposable disposable = enumerator2 as IDisposable;
							bool flag6 = disposable != null;
							if (flag6)
							{
								disposable.Dispose();
							}
						}
					}
				}
			}
			finally
			{
				IDisposable disposable2 = enumerator as IDisposable;
				bool flag7 = disposable2 != null;
				if (flag7)
				{
					disposable2.Dispose();
				}
			}
		}

		/// <summary>
		/// Empties theObjects only; transparentBeams is left as it is, so boughs hidden by
		/// AddTransparentBeam stay out of the view until ClearTransparentBeams runs.
		/// </summary>
		public void ClearObjects()
		{
			this.theObjects.Clear();
		}

		/// <summary>
		/// Removes every item whose runtime type is type or derives from it; interfaces are not
		/// matched because IsSubclassOf does not look at them. Matches are collected first and
		/// removed in a second pass, because an ArrayList throws if it is changed while it is being
		/// enumerated.
		/// </summary>
		private void RemoveObjectsOfType(Type type)
		{
			ArrayList arrayList = new ArrayList();
			IEnumerator enumerator = this.theObjects.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					object current = enumerator.Current;
					bool flag = current.GetType().Equals(type) || current.GetType().IsSubclassOf(type);
					if (flag)
					{
						int index = arrayList.Add(current);
					}
				}
			}
			finally
			{
				IDisposable disposable = enumerator as IDisposable;
				bool flag2 = disposable != null;
				if (flag2)
				{
					disposable.Dispose();
				}
			}
			// Each collected entry removes one occurrence, so a beam added twice is collected
			// twice and both copies go.
			enumerator = arrayList.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					object obj = enumerator.Current;
					this.theObjects.Remove(obj);
				}
			}
			finally
			{
				IDisposable disposable2 = enumerator as IDisposable;
				bool flag3 = disposable2 != null;
				if (flag3)
				{
					disposable2.Dispose();
				}
			}
		}

		public void ClearTargetBeams()
		{
			this.RemoveObjectsOfType(typeof(TargetBeam));
		}

		/// <summary>
		/// Removes the TransparentBeam items from theObjects and reinserts each tracked bough into
		/// the document view, undoing what AddTransparentBeam did. doc must not be null when any
		/// beams are tracked.
		/// </summary>
		public void ClearTransparentBeams(CyCore.Document doc)
		{
			this.RemoveObjectsOfType(typeof(TransparentBeam));
			foreach (TransparentBeam current in this.transparentBeams)
			{
				doc.ViewManInsert(current.bough, false);
			}
			this.transparentBeams.Clear();
		}

		public void ClearBeams()
		{
			// Matches AECNcNodeElement and its subclasses; TargetBeam and TransparentBeam wrappers
			// are matched only if they derive from it.
			this.RemoveObjectsOfType(typeof(AECNcNodeElement));
		}

		public void ClearPlanes()
		{
			this.RemoveObjectsOfType(typeof(Triangle3List));
		}

		public void ClearPlanePNs()
		{
			this.RemoveObjectsOfType(typeof(PlanePN));
		}

		public void ClearLines()
		{
			this.RemoveObjectsOfType(typeof(Line3));
		}

		public void ClearSystemAxis()
		{
			this.RemoveObjectsOfType(typeof(RayXYZ));
		}

		public void ClearSystemNodes()
		{
			// Removes every Vector3 item, whatever method added it.
			this.RemoveObjectsOfType(typeof(Vector3));
		}

		/// <summary>
		/// Duplicates are allowed; a beam added twice is drawn twice.
		/// </summary>
		public void AddBeam(AECNcNodeElement beam)
		{
			int index = this.theObjects.Add(beam);
		}

		public void AddTargetBeam(TargetBeam tBeam)
		{
			int index = this.theObjects.Add(tBeam);
		}

		/// <summary>
		/// Adds the beam to the drawing list, removes its bough from the document view so only the
		/// cursor's translucent copy shows, and records it so ClearTransparentBeams can put the
		/// bough back.
		/// </summary>
		public void AddTransparentBeam(CyCore.Document doc, TransparentBeam tBeam)
		{
			int index = this.theObjects.Add(tBeam);
			doc.ViewManRemove(tBeam.bough, false);
			this.transparentBeams.Add(tBeam);
		}

		public void AddPlane(Triangle3List triList)
		{
			int index = this.theObjects.Add(triList);
		}

		/// <summary>
		/// DrawHipBirdMouth3D uses only the first three PlanePN items, in the order they were
		/// added.
		/// </summary>
		public void AddHipBirdMouthPlane(PlanePN pl1)
		{
			int index = this.theObjects.Add(pl1);
		}

		public void AddLine(Line3 line)
		{
			int index = this.theObjects.Add(line);
		}

		/// <summary>
		/// Every node is outlined in 2D, but only the first one added is crossed in 3D.
		/// </summary>
		public void AddSystemNode(Vector3 node)
		{
			int index = this.theObjects.Add(node);
		}

		/// <summary>
		/// The box along the axis is drawn only when the ray's Tag is an AECNcNodeElement whose box
		/// parameters can be found; otherwise only the axis line appears.
		/// </summary>
		public void AddSystemAxis(RayXYZ axis)
		{
			this.theObjects.Add(axis);
		}
	}
}
