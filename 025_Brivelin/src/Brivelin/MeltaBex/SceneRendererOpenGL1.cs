/*
 * Draws scene-graph content with fixed-function OpenGL through Tao. This covers node meshes with
 * material choice, ghost copies and deferred transparent nodes, plus overlays of colored 3D lines,
 * normals, snap-point markers, measurement lines with labels, and 3D text. Screen-sized overlays
 * are projected on the CPU: a point goes through its node's world matrix, the matrix from L() and
 * ProjectionMatrix (via Transform), then is submitted as a homogeneous vertex while modelview and
 * projection are identity. RenderSnapPoints only gathers marker positions into ix per node, and
 * RenderSnapPointMarkers draws them all later. Anti-aliased output runs RenderStandardScene twice
 * with UR set to 1 and then 2, which RenderNodesAntiAli reads to either fill depth or draw edges.
 */
using System;
using System.Runtime.CompilerServices;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Tao.Platform.Windows;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Geometry;
using Tao.OpenGl;

namespace Brivelin.MeltaBex
{
	/// <summary>
	/// Renders the current scenegraph in OpenGL
	/// </summary>
	internal partial class SceneRendererOpenGL1 : SceneRenderer
	{
		private IDisplayList CurrentDisplayList { get; }

		/// <summary>
		/// Renders the vertex and/or face normals of a node as short lines
		/// </summary>
		/// <param name="node">The node whose normals will be rendered</param>
		/// <param name="vertexNormals">true to render the vertex normals</param>
		/// <param name="faceNormals">true to render the face normals</param>
		private void RenderNormals(ISceneNode node, bool vertexNormals, bool faceNormals)
		{
			// Nothing is drawn when neither kind of normal is requested or the node has no display
			// list.
			if (!vertexNormals && !faceNormals || node.DisplayList == null)
				return;

			IBounds bounds = node.WorldBounds;
			// Normal lines scale with the node: a world box from (0,0,0) to (60,0,0) has diagonal
			// 60, so each line is 1.0 long.
			double length = bounds.BoxMax.GetDistanceTo(bounds.BoxMin) / 60.0;

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();

			// Points are taken through the world matrix on the CPU below, so the modelview is
			// replaced by the matrix from L(). The pop at the end restores the previous matrix.
			iw = this.L().AsArray;
			Gl.glLoadMatrixd(iw);

			Matrix4 world = node.WorldTransform.Matrix;

			// Translation sits in row 3 (as Transform shows), so clearing it keeps only the linear
			// part, which is all a direction should be affected by.
			Matrix4 rotation = new Matrix4(world);
			rotation[3, 0] = 0.0;
			rotation[3, 1] = 0.0;
			rotation[3, 2] = 0.0;

			// The inverse transpose of the linear part keeps normals perpendicular to surfaces
			// under non-uniform scaling, where the plain matrix would tilt them.
			Matrix4 normalMatrix = rotation.Inverse().Transposed();

			Gl.glBegin(Gl.GL_LINES);

			IDisplayList dl = node.DisplayList;

			Vector3 point = new Vector3();
			Vector3 normal = new Vector3();
			Vector3 corner = new Vector3();

			if (vertexNormals)
			{
				Gl.glColor3d(0.0, 1.0, 0.0);

				for (int i = 0; i < dl.VertexCount; ++i)
				{
					dl.GetVertex(i, point);
					dl.GetNormal(i, normal);

					point.Transform(world);
					normal.Transform(normalMatrix);
					// The normal matrix can change the vector's length, so it is renormalized
					// before being scaled by the common length.
					normal.Normalize();

					Gl.glVertex3d(point.x, point.y, point.z);
					Gl.glVertex3d(point.x + normal.x * length, point.y + normal.y * length, point.z + normal.z * length);
				}
			}

			if (faceNormals)
			{
				Gl.glColor3d(1.0, 0.0, 0.0);

				for (int i = 0; i < dl.FaceCount; ++i)
				{
					int i1 = 0;
					int i2 = 0;
					int i3 = 0;

					dl.GetFace(i, ref i1, ref i2, ref i3);

					// Center of the face
					dl.GetVertex(i1, point);
					dl.GetVertex(i2, corner);
					point.Translate(corner);
					dl.GetVertex(i3, corner);
					point.Translate(corner);

					// Summing the three corners and dividing by three gives the centroid, e.g.
					// (0,0,0), (3,0,0), (0,3,0) give (1,1,0).
					point.x /= 3.0;
					point.y /= 3.0;
					point.z /= 3.0;

					point.Transform(world);

					// The stored face normal is used rather than one rebuilt from the corners, so
					// its direction follows the display list's own data.
					normal.CopyValuesFrom(dl.FaceNormals[i]);
					normal.Transform(normalMatrix);
					normal.Normalize();

					Gl.glVertex3d(point.x, point.y, point.z);
					Gl.glVertex3d(point.x + normal.x * length, point.y + normal.y * length, point.z + normal.z * length);
				}
			}

			// Resetting to white before glEnd keeps later drawing from inheriting the green or red
			// normal color.
			Gl.glColor3d(1.0, 1.0, 1.0);

			Gl.glEnd();

			Gl.glPopMatrix();
		}

		/// <summary>
		/// Renders the colored 3D lines of a node
		/// </summary>
		/// <param name="node">The node whose lines will be rendered</param>
		private void RenderColoredLines(ISceneNode node)
		{
			// These track the state of the open GL_LINES batch; width and depth test cannot be
			// changed between glBegin and glEnd.
			bool onTop = false;
			float width = 1.0f;
			bool selected = false;

			Gl.glLineWidth(width);
			Gl.glBegin(Gl.GL_LINES);

			foreach (ColoredLine3 line in node.Lines3D)
			{
				// The batch is closed and reopened whenever StayOnTop or width changes, and around
				// every selected line. Because of this, a selected line gets its own width of 3
				// and the next line goes back to its own width.
				if (onTop != line.StayOnTop || Math.Abs(line.Width - width) > 1e-05f || line.Selected || selected)
				{
					Gl.glEnd();

					onTop = line.StayOnTop;
					width = line.Width;
					selected = line.Selected;

					if (onTop)
						Gl.glDisable(Gl.GL_DEPTH_TEST);
					else
						Gl.glEnable(Gl.GL_DEPTH_TEST);

					if (line.Selected)
						Gl.glLineWidth(3.0f);
					else
						Gl.glLineWidth(line.Width);

					Gl.glBegin(Gl.GL_LINES);
				}

				if (line.Selected)
					Gl.glColor3d(line.SelectedColor.r, line.SelectedColor.g, line.SelectedColor.b);
				else
					Gl.glColor3d(line.Color.r, line.Color.g, line.Color.b);

				if (line.Endless)
				{
					// An endless line is stretched 10000 times its segment in both directions from
					// p1, e.g. p1 (0,0,0), p2 (1,0,0) gives a line from (10000,0,0) to
					// (-10000,0,0).
					Vector3 direction = (line.Line.p2 - line.Line.p1) * 10000.0;
					Vector3 start = line.Line.p1 + direction;
					Vector3 end = line.Line.p1 - direction;

					Gl.glVertex3d(start.x, start.y, start.z);
					Gl.glVertex3d(end.x, end.y, end.z);
				}
				else
				{
					Gl.glVertex3d(line.Line.p1.x, line.Line.p1.y, line.Line.p1.z);
					Gl.glVertex3d(line.Line.p2.x, line.Line.p2.y, line.Line.p2.z);
				}
			}

			Gl.glEnd();

			// If the last batch was drawn on top, the depth test is switched back on.
			if (onTop)
				Gl.glEnable(Gl.GL_DEPTH_TEST);
		}

		/// <summary>
		/// Renders a SceneNode
		/// </summary>
		/// <param name="node">The node to render.</param>
		private void RenderNodes(ISceneNode node)
		{
			if (node == null)
				return;
			
			IDisplayList dl = node.DisplayList;
			
			if (dl != null && dl.FaceCount > 0 && dl.VertexCount > 0)
			{
				IMaterial material = dl.Material;

				if (material == null)
					material = SceneManager.DefaultMaterial;

				// The selection material takes priority over the transparent one, which takes
				// priority over the highlight one. TwoSided is copied onto the shared selection
				// material, so selected nodes keep the sidedness of the material they replace.
				if (SelectionMethod == SelectionMode.Material && node.IsSelected)
				{
					SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
					material = SceneManager.SelectionMaterial;
				}
				else if (node.IsTransparent)
					material = SceneManager.TransparentMaterial;
				else if (node.IsHighlighted)
					material = SceneManager.HighlightMaterial;

				// Transparent materials are handed to QueueTransparentNode instead of being drawn
				// now, unless im is set.
				if (material.HasTransparency && !im)
					QueueTransparentNode(node);
				else
				{
					ApplyMaterial(material, false, node.TextureTransform.Matrix);
					RenderDisplayList(dl);

					if (node.HasGhost)
					{
						// With its translation cleared, the inverse world matrix turns GhostOffset
						// into a direction in the node's local space. That direction is then used
						// with glTranslated on the current matrix.
						Matrix4 inverse = new Matrix4(node.WorldTransform.InverseMatrix);
						inverse[3, 0] = inverse[3, 1] = inverse[3, 2] = 0.0;

						Vector3 offset = node.GhostOffset.Transformed(inverse);

						// The ghost is drawn shifted by the negated offset, and the translation is
						// undone afterwards so later drawing of this node is not moved.
						Gl.glTranslated(-offset.x, -offset.y, -offset.z);

						ApplyMaterial(material, true, node.TextureTransform.Matrix);
						RenderDisplayList(dl);

						Gl.glTranslated(offset.x, offset.y, offset.z);
					}
				}
			}

			if (node.Selected)
			{
				if (SelectionMethod == SelectionMode.BoundingBox)
				{
					// Overlays are drawn unlit and unblended. Afterwards only lighting is switched
					// back on and the color is reset to white.
					Gl.glDisable(Gl.GL_LIGHTING);
					Gl.glDisable(Gl.GL_BLEND);

					RenderNodeBoundingBox(node);
					Gl.glColor3d(1.0, 1.0, 1.0);

					Gl.glEnable(Gl.GL_LIGHTING);
					ii = null;
				}
			}

			// Colored lines 3D

			if (node.HasLines3D)
			{
				Gl.glDisable(Gl.GL_LIGHTING);
				Gl.glDisable(Gl.GL_BLEND);

				RenderColoredLines(node);
				Gl.glColor3d(1.0, 1.0, 1.0);

				Gl.glEnable(Gl.GL_LIGHTING);
				ii = null;
			}
				
			// Normals
				
			if (ShowVertexNormals || ShowFaceNormals)
			{
				Gl.glDisable(Gl.GL_LIGHTING);
				Gl.glDisable(Gl.GL_BLEND);

				RenderNormals(node, ShowVertexNormals, ShowFaceNormals);
				Gl.glColor3d(1.0, 1.0, 1.0);

				Gl.glEnable(Gl.GL_LIGHTING);
				ii = null;
			}
				
			// Snap-markers
				
			RenderSnapPoints(node);
		}
		
		/// <summary>
		/// Renders a SceneNode in the current anti-aliasing pass
		/// </summary>
		/// <param name="node">The node to render.</param>
		/// <remarks>
		/// In pass 1 the polygons are filled, in pass 2 the edges are drawn as lines.
		/// </remarks>
		private void RenderNodesAntiAli(ISceneNode node)
		{
			if (node == null)
				return;
			
			IDisplayList dl = node.DisplayList;
			
			if (dl != null)
			{
				if (dl.FaceCount > 0 && dl.VertexCount > 0)
				{
					// Pass 1 runs with the color mask off, so this only writes depth. The material
					// is resolved here only to decide whether the node takes part.
					if (UR == 1)
					{
						IMaterial material = dl.Material;
						
						if (material == null)
							material = SceneManager.DefaultMaterial;
						
						if (SelectionMethod == SelectionMode.Material && node.IsSelected)
						{
							SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
							material = SceneManager.SelectionMaterial;
						}
						else if (node.IsTransparent)
							material = SceneManager.TransparentMaterial;
						else if (node.IsHighlighted)
							material = SceneManager.HighlightMaterial;
						
						if (material.HasTransparency)
						{
							// Nodes more than 25% transparent write no depth in pass 1, so they do
							// not hide edges behind them in the line pass.
							if (material.Transparency > 0.25)
								return;
						}
						
						RenderDisplayList(dl);
					}
					else if (UR == 2)
					{
						IMaterial material = dl.Material;
						
						if (material == null)
							material = SceneManager.DefaultMaterial;
						
						if (SelectionMethod == SelectionMode.Material && node.IsSelected)
						{
							SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
							material = SceneManager.SelectionMaterial;
						}
						else if (node.IsTransparent)
							material = SceneManager.TransparentMaterial;
						else if (node.IsHighlighted)
							material = SceneManager.HighlightMaterial;
						
						Color4 color = material.BaseColor;
						
						// Without a material color the edges are white; FixedLines then overrides
						// any material color with FixedLineColor.
						if (!material.HasColor)
							color.Set(1.0f, 1.0f, 1.0f, 0.0f);
						
						if (this.FixedLines)
							color = this.FixedLineColor;
						
						VertexArray vertices = dl.Vertices;
						
						Gl.glBegin(Gl.GL_LINES);

						Gl.glColor3d(color.r, color.g, color.b);
						
						// Each triangle's three edges are sent as separate segments from the flat
						// index array (three indices per face), so an edge shared by two faces is
						// drawn twice.
						for (int i = 0; i < dl.FaceCount; ++i)
						{
							Vertex p1 = vertices.GetItem(dl.Faces[i * 3]);
							Vertex p2 = vertices.GetItem(dl.Faces[i * 3 + 1]);
							Vertex p3 = vertices.GetItem(dl.Faces[i * 3 + 2]);
							
							Gl.glVertex3d(p1.x, p1.y, p1.z);
							Gl.glVertex3d(p2.x, p2.y, p2.z);
							
							Gl.glVertex3d(p2.x, p2.y, p2.z);
							Gl.glVertex3d(p3.x, p3.y, p3.z);
							
							Gl.glVertex3d(p3.x, p3.y, p3.z);
							Gl.glVertex3d(p1.x, p1.y, p1.z);
						}
						
						Gl.glEnd();
					}
				}
			}

			// Selection boxes, colored lines, normals and snap points are added only in the line
			// pass, so they appear once per frame.
			if (UR == 2) // line pass
			{
				if (node.Selected)
				{
					if (SelectionMethod == SelectionMode.BoundingBox)
					{
						RenderNodeBoundingBox(node);
						Gl.glColor3d(1.0, 1.0, 1.0);
					}
				}

				if (node.HasLines3D)
				{
					RenderColoredLines(node);

					Gl.glColor3d(1.0, 1.0, 1.0);
				}
				
				// Normals
				
				if (ShowVertexNormals || ShowFaceNormals)
				{
					RenderNormals(node, ShowVertexNormals, ShowFaceNormals);
					
					Gl.glColor3d(1.0, 1.0, 1.0);
				}
				
				// Snap-markers
				
				RenderSnapPoints(node);
			}
		}
		
		/// <summary>
		/// Renders the scene with anti-aliasing
		/// </summary>
		/// <param name="scene">Scene to render.</param>
		private void RenderSceneAntiAli(ISceneGraph scene)
		{
			// 1st pass
			
			// Disable texturing
			Gl.glDisable(Gl.GL_TEXTURE_2D);
			
			// Enable polygon offset
			Gl.glEnable(Gl.GL_POLYGON_OFFSET_FILL);
			
			// Polygon offset pushes the filled depth slightly back, so pass-2 lines at the same
			// depth pass the depth test instead of flickering against their faces.
			Gl.glPolygonOffset(5.0f, 0.10f);
			
			// Polygon fill
			Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL);
			
			// Mask off colors & z-mask on
			Gl.glColorMask(Gl.GL_FALSE, Gl.GL_FALSE, Gl.GL_FALSE, Gl.GL_FALSE);
			// Colors are masked while depth writes stay on, so pass 1 only lays down the depth
			// buffer for hidden-line removal.
			Gl.glDepthMask(Gl.GL_TRUE);
			
			UR = 1;
			
			//drawing commands
			RenderStandardScene(scene);
			
			// Unmask colors
			Gl.glColorMask(Gl.GL_TRUE, Gl.GL_TRUE, Gl.GL_TRUE, Gl.GL_TRUE);
			
			// Wireframe render
			Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_LINE);
			
			// Disable polygon offset
			Gl.glDisable(Gl.GL_POLYGON_OFFSET_FILL);
			
			// Anti-aliased lines
			Gl.glEnable(Gl.GL_LINE_SMOOTH);
			// Smoothed lines write partial alpha at their edges, which this blend function mixes
			// with the background.
			Gl.glEnable(Gl.GL_BLEND);
			Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA);
			
			// 2nd pass
			
			UR = 2;
			
			RenderStandardScene(scene);
			
			// Switch off anti-aliased lines
			Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL);
			Gl.glDisable(Gl.GL_BLEND);
			Gl.glDisable(Gl.GL_LINE_SMOOTH);
			
			// UR is set back to 0 after both passes.
			UR = 0;
			
		}

		/// <summary>
		/// Multiplies the point as a row vector by pm, with translation in row 3, writing x, y, z
		/// back into point and returning w undivided. With the identity matrix w is 1. If column 3
		/// is all zero except -1 at [2,3], then w equals -z.
		/// </summary>
		private double Transform(Vector3 point, Matrix4 pm)
		{
			double x = point.x * pm[0, 0] + point.y * pm[1, 0] + point.z * pm[2, 0] + pm[3, 0];
			double y = point.x * pm[0, 1] + point.y * pm[1, 1] + point.z * pm[2, 1] + pm[3, 1];
			double z = point.x * pm[0, 2] + point.y * pm[1, 2] + point.z * pm[2, 2] + pm[3, 2];
			double w = point.x * pm[0, 3] + point.y * pm[1, 3] + point.z * pm[2, 3] + pm[3, 3];

			point.x = x;
			point.y = y;
			point.z = z;

			return w;
		}
		
		/// <summary>
		/// Collects the snap-points of a node for rendering
		/// </summary>
		/// <param name="node">The Node whose snap-points will be rendered</param>
		private void RenderSnapPoints(ISceneNode node)
		{
			// Nothing is collected when the node has no snap points, markers are hidden, or they
			// would be more than 95% transparent.
			if (node.HasSnapPoints == false || this.SnapPointsVisible == false || this.SnapPointTransparency > 0.95)
				return;

			IVector3List points = node.SnapPoints;

			Matrix4 pm = this.ProjectionMatrix;

			foreach (Vector3 p in points)
			{
				// KR records the index this point will take in ix, so RenderSnapPointMarkers can
				// pick it out for the highlight color.
				if (p == this.HilitedSnapPoint)
					KR = ix.Count;

				Vector3 tp = new Vector3(p);

				tp.Transform(node.WorldTransform.Matrix);
				tp.Transform(this.L());

				// The clip-space w is kept with the point, because glVertex4d later divides by it
				// and the marker offsets are scaled by it.
				double scaling = Transform(tp, pm);

				Vector4 m = new Vector4(tp.x, tp.y, tp.z, scaling);

				ix.Add(m);
			}
		}

		/// <summary>
		/// Renders the collected snap-points as filled circles
		/// </summary>
		private void RenderSnapPointMarkers()
		{
			Gl.glDisable(Gl.GL_LIGHTING);
			Gl.glDisable(Gl.GL_BLEND);
			Gl.glDisable(Gl.GL_TEXTURE_2D);

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
			// Identity modelview and projection make OpenGL take the collected clip-space
			// coordinates unchanged.
			Gl.glLoadIdentity();

			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();

			// Blending is only switched on when markers are more than 5% transparent.
			if (SnapPointTransparency > 0.05)
			{
				Gl.glEnable(Gl.GL_BLEND);
				Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA);
			}

			int index = 0;

			foreach (Vector4 m in ix)
			{
				// Only the entry at index KR gets the highlight color.
				if (index == KR)
					Gl.glColor4d(this.SnapPointHiliteColor.r, this.SnapPointHiliteColor.g, this.SnapPointHiliteColor.b, 1.0 - this.SnapPointTransparency);
				else
					Gl.glColor4d(this.SnapPointColor.r, this.SnapPointColor.g, this.SnapPointColor.b, 1.0 - this.SnapPointTransparency);

				index++;

				// Radius per unit of window height, e.g. Height 600 and SnapPointRadius 12 give
				// delta 0.02.
				double delta = 1.0 / Height * SnapPointRadius;

				// Multiplying by w cancels the later division, so marker size does not depend on
				// depth. The factor Height/Width keeps circles round, e.g. Width 800 turns 0.02
				// into dx = 0.015 * w.
				double dx = m.w * ((double)Height / (double)Width) * delta;
				double dy = m.w * delta;

				Gl.glBegin(Gl.GL_TRIANGLE_FAN);
				// The fan starts at the marker center; the loop runs to i == steps, so the last
				// rim vertex repeats the first and closes the circle.
				Gl.glVertex4d(m.x, m.y, m.z, m.w);

				// The circle has radius/2 segments, at least three, so a radius below 2 still gives
				// a valid angle step.
				int steps = Math.Max(SnapPointRadius / 2, 3);

				for (int i = 0; i <= steps; ++i)
				{
					double fi = i * 2.0 * Math.PI / (double)steps;

					double cs = Math.Cos(fi);
					double sn = Math.Sin(fi);

					Gl.glVertex4d(m.x + dx * cs, m.y + dy * sn, m.z, m.w);
				}

				Gl.glEnd();
			}

			if (SnapPointTransparency > 0.05)
			{
				Gl.glDisable(Gl.GL_BLEND);
			}

			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPopMatrix();

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();

			Gl.glColor3d(1.0, 1.0, 1.0);

			Gl.glEnable(Gl.GL_LIGHTING);
		}

		/// <summary>
		/// Prints a text centered at the current position using the font display lists
		/// </summary>
		/// <param name="text">The text to print</param>
		private void PrintText(String text)
		{
			double width = 0.0;
			double height = -1.0;

			// Each character is cast to a byte, which is both the index into ij and the offset
			// from the list base passed to glCallLists.
			byte[] chars = new byte[text.Length];

			for (int i = 0; i < text.Length; ++i)
			{
				chars[i] = (byte)text[i];

				width += ij[chars[i]].gmfCellIncX;

				if (ij[chars[i]].gmfBlackBoxY > height)
					height = ij[chars[i]].gmfBlackBoxY;
			}

			// Shifts by half the summed advance and half the tallest glyph to center the text,
			// e.g. advances 0.6 and 0.7 give a shift of -0.65 in x.
			Gl.glTranslated(-width / 2.0, -height / 2.0, 0.0);

			// Saving list and polygon attributes makes the glListBase change local to this call.
			Gl.glPushAttrib(Gl.GL_LIST_BIT | Gl.GL_POLYGON_BIT);
			Gl.glListBase(DR);
			Gl.glCallLists(text.Length, Gl.GL_UNSIGNED_BYTE, chars);
			Gl.glPopAttrib();
		}

		/// <summary>
		/// Renders the snap-points of all measurements into the scene
		/// </summary>
		/// <param name="scene">The scene whose measures snap-points will be rendered</param>
		private void RenderMeasureSnaps(ISceneGraph scene)
		{
			if (this.SnapPointTransparency > 0.95)
				return;

			IMeasurement3DList measurements = scene.Measures;
			
			if (measurements.Count == 0)
				return;
			
			Gl.glDisable(Gl.GL_LIGHTING);
			Gl.glDisable(Gl.GL_TEXTURE_2D);
			Gl.glDisable(Gl.GL_BLEND);
			
			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();
			
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();

			if (SnapPointTransparency > 0.05)
			{
				Gl.glEnable(Gl.GL_BLEND);
				Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA);
			}
			
			// This uses the same screen-constant marker size as RenderSnapPointMarkers.
			double Delta = 1.0 / this.Height * this.SnapPointRadius;
			
			int steps = Math.Max(this.SnapPointRadius / 2, 3);

			Matrix4 cm = this.L();
			Matrix4 pm = this.ProjectionMatrix;

			foreach (Measurement3D entity in measurements)
			{
				// A point left null means its node was missing or hidden; scale stays 1.0 in that
				// case.
				Vector3 tPoint1 = null;
				Vector3 tPoint2 = null;
				Vector3 oPoint1 = null;
				Vector3 oPoint2 = null;
				double scale1 = 1.0;
				double scale2 = 1.0;

				if (entity.Selected)
					Gl.glColor4d(this.SnapPointHiliteColor.r, this.SnapPointHiliteColor.g, this.SnapPointHiliteColor.b, 1.0 - this.SnapPointTransparency);
				else
					Gl.glColor4d(this.SnapPointColor.r, this.SnapPointColor.g, this.SnapPointColor.b, 1.0 - this.SnapPointTransparency);

				if (entity.Node1 != null)
				{
					if (entity.Node1.Visible)
					{
						tPoint1 = new Vector3(entity.Position1);

						tPoint1.Transform(entity.Node1.WorldTransform.Matrix);

						oPoint1 = new Vector3(tPoint1);

						tPoint1.Transform(cm);
						scale1 = Transform(tPoint1, pm);
						
						double dx = scale1 * ((double)Height / (double)Width) * Delta;
						double dy = scale1 * Delta;
						
						Gl.glBegin(Gl.GL_TRIANGLE_FAN);
						Gl.glVertex4d(tPoint1.x, tPoint1.y, tPoint1.z, scale1);
						
						for (int i = 0; i <= steps; ++i)
						{
							double fi = i * 2.0 * Math.PI / (double)steps;
							
							double cs = Math.Cos(fi);
							double sn = Math.Sin(fi);
							
							Gl.glVertex4d(tPoint1.x + dx * cs, tPoint1.y + dy * sn, tPoint1.z, scale1);
						}
						
						Gl.glEnd();
					}
				}

				if (entity.Node2 != null)
				{
					if (entity.Node2.Visible)
					{
						tPoint2 = new Vector3(entity.Position2);
					
						tPoint2.Transform(entity.Node2.WorldTransform.Matrix);

						oPoint2 = new Vector3(tPoint2);
						
						tPoint2.Transform(cm);
						scale2 = Transform(tPoint2, pm);

						double dx = scale2 * ((double)Height / (double)Width) * Delta;
						double dy = scale2 * Delta;
					
						Gl.glBegin(Gl.GL_TRIANGLE_FAN);
						Gl.glVertex4d(tPoint2.x, tPoint2.y, tPoint2.z, scale2);
					
						for (int i = 0; i <= steps; ++i)
						{
							double fi = i * 2.0 * Math.PI / (double)steps;
						
							double cs = Math.Cos(fi);
							double sn = Math.Sin(fi);
						
							Gl.glVertex4d(tPoint2.x + dx * cs, tPoint2.y + dy * sn, tPoint2.z, scale2);
						}
					
						Gl.glEnd();
					}
				}
				
				// A connecting line and label are drawn only when both endpoints were drawn and do
				// not coincide.
				if (tPoint1 != null && tPoint2 != null && !tPoint1.NearEqual(tPoint2))
				{
					Gl.glBegin(Gl.GL_LINES);
					Gl.glVertex4d(tPoint1.x, tPoint1.y, (tPoint1.z / scale1 - 0.025) * scale1, scale1);
					Gl.glVertex4d(tPoint2.x, tPoint2.y, (tPoint2.z / scale2 - 0.025) * scale2, scale2);
					Gl.glEnd();

					// Node1 and Node2 are non-null here, since both points were set. The world
					// distance is scaled by the measurement's Factor.
					double length = entity.Position1.Transformed(entity.Node1.WorldTransform.Matrix).GetDistanceTo(entity.Position2.Transformed(entity.Node2.WorldTransform.Matrix)) * entity.Factor;

					// The format and separator text come from Strings.L, with the measurement's
					// Label appended.
					String text = length.ToString(Strings.L(17680)) + Strings.L(17683) + entity.Label;
					
					Gl.glMatrixMode(Gl.GL_MODELVIEW);
					Gl.glPushMatrix();
					
					Vector3 textPos = (oPoint1 + oPoint2) / 2.0;
					textPos.Transform(cm);

					double scaling = Transform(textPos, pm);
					

					// Dividing by w gives normalized device coordinates, which the identity
					// matrices take unchanged as the translation.
					textPos *= 1.0 / scaling;

					// The text is scaled so one font unit is 24/Height of the view, e.g. 0.04 at
					// Height 600.
					double pixelDelta = 1.0 / Height * 24.0;
					
					// The extra -0.05 in depth places the label in front of the line.
					Gl.glTranslated(textPos.x, textPos.y, textPos.z - 0.05);
					Gl.glScaled(pixelDelta, pixelDelta, 1.0);

					PrintText(text);

					Gl.glPopMatrix();
				}
			}

			if (SnapPointTransparency > 0.05)
			{
				Gl.glDisable(Gl.GL_BLEND);
			}
			
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPopMatrix();

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();
			
			Gl.glColor3d(1.0, 1.0, 1.0);

			Gl.glEnable(Gl.GL_LIGHTING);
			
			ii = null;
		}

		/// <summary>
		/// Renders the items of a Text3DList into the scene
		/// </summary>
		/// <param name="scene">The scene whose text entities will be rendered</param>
		private void RenderText3DList(ISceneGraph scene)
		{
			if (this.SnapPointTransparency > 0.95)
				return;

			IText3DList texts = scene.Texts;

			if (texts.Count == 0)
				return;

			Gl.glDisable(Gl.GL_LIGHTING);
			Gl.glDisable(Gl.GL_TEXTURE_2D);
			Gl.glDisable(Gl.GL_BLEND);
			
			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();
			
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();
			
			if (SnapPointTransparency > 0.05)
			{
				Gl.glEnable(Gl.GL_BLEND);
				Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA);
			}

			Matrix4 cm = this.L();
			Matrix4 pm = this.ProjectionMatrix;

			foreach (Text3D entity in texts)
			{
				Vector3 tPoint1 = null;
				
				if (entity.Selected)
					Gl.glColor4d(this.SnapPointHiliteColor.r, this.SnapPointHiliteColor.g, this.SnapPointHiliteColor.b, 1.0 - this.SnapPointTransparency);
				else if (entity.Color != null)
					Gl.glColor4d(entity.Color.r, entity.Color.g, entity.Color.b, entity.Color.a);
				else
					Gl.glColor4d(this.SnapPointColor.r, this.SnapPointColor.g, this.SnapPointColor.b, 1.0 - this.SnapPointTransparency);
					
				// Texts without a Node1 are skipped.
				if (entity.Node1 != null)
				{
					tPoint1 = new Vector3(entity.Position1);
					
					tPoint1.Transform(entity.Node1.WorldTransform.Matrix);
					
					Vector3 oPoint1 = new Vector3(tPoint1);
					
					String text = entity.Label;
					
					Gl.glMatrixMode(Gl.GL_MODELVIEW);
					Gl.glPushMatrix();
					
					Vector3 textPos = new Vector3(oPoint1);
					
					textPos.Transform(cm);
					
					double w = this.Transform(textPos, pm);

					textPos *= 1.0 / w;

					// Text height follows each entity's HeightPixel in the same way the
					// measurement labels use 24.
					double pixelDelta = 1.0 / Height * entity.HeightPixel;
					
					Gl.glTranslated(textPos.x, textPos.y, textPos.z - 0.05);
					Gl.glScaled(pixelDelta, pixelDelta, 1.0);

					this.PrintText(text);

					Gl.glPopMatrix();
				}
			}

			if (SnapPointTransparency > 0.05)
			{
				Gl.glDisable(Gl.GL_BLEND);
			}
			
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPopMatrix();

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();

			Gl.glColor3d(1.0, 1.0, 1.0);

			Gl.glEnable(Gl.GL_LIGHTING);
			
			ii = null;
		}

		/// <summary>
		/// Renders the elements of a SceneGraph into the current scene
		/// </summary>
		/// <param name="scene">a Scenegraph to render</param>
		private void RenderStandardScene(ISceneGraph scene)
		{
			// ik holds the scene only while nodes render themselves through node.Render(this), and
			// is cleared afterwards.
			this.ik = scene;

			foreach (ISceneNode node in scene.Objects)
			{
				if (node != null)
					node.Render(this);
			}

			this.ik = null;
		}

		/// <summary>
		/// Renders the elements of a SceneGraph with flat shading
		/// </summary>
		/// <param name="scene">a Scenegraph to render</param>
		private void RenderFlatScene(ISceneGraph scene)
		{
			// Flat shading is not reset here, so it remains in effect after this call.
			Gl.glShadeModel(Gl.GL_FLAT);

			RenderStandardScene(scene);
		}
	}
}
