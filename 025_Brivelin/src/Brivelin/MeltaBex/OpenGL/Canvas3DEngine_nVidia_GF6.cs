using System;
using System.Drawing;
using Tao.OpenGl;
using Tao.Platform.Windows;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Engines;
using Brivelin.MeltaBex.Engines.Prelighting;
using Brivelin.MeltaBex.Engines.Materiallighting;
using Brivelin.DataStructures.Tables;

namespace Brivelin.MeltaBex.OpenGL
{
	/// <summary>
	/// Default OpenGL Canvas3D-Engine tweaked for NVidia GeForce 6, version UStdwt_ShadowMap
	/// </summary>
	internal partial class Canvas3DEngine_nVidia_GF6 : Canvas3DEngineBase {

		#region properties
		private IDisplayList CurrentDisplayList { get { return fv.CurrentDisplayList; } }
		#endregion



		/// <summary>
		/// On-Screen Label Rendering
		/// </summary>
		/// <param name="objects"></param>
		/// <param name="UseShader"></param>
		private void RenderText(ISceneGraph objects, ref bool UseShader) {
			// Above 0.95 transparency labels are skipped entirely, since they would be close to
			// invisible anyway.
			if(SnapPointTransparency > 0.95) return;
			IText3DList texts = objects.Texts;
			if(texts.Count == 0) return;
			// The shader program is loaded and bound only once per frame. UseShader is passed by
			// ref so that later passes can reuse it.
			int ShaderIndex = GB;
			if(!UseShader) {
				ShaderIndex = LoadShader(ref GB, gg, hg, ref gf, ref YL);
				Gl.glUseProgram(ShaderIndex);
				UseShader = true;
			}
			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPushMatrix();
			// With identity matrices, positions are passed already in view space and scaled by
			// GetDistanceToCam. That keeps each label at a constant pixel height whatever its
			// depth.
			Gl.glLoadIdentity();									// orthogonal approximation of final projection
			// Blending is switched on only above 0.05 transparency, and it must be switched off
			// again with the same test.
			if(SnapPointTransparency > 0.05) {
				Gl.glEnable(Gl.GL_BLEND);
				Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA);
			}
			Matrix4 ViewM = GetCurrentViewTransform();
			Matrix4 ProM = GetCurrentProjectionTransform();
			double PixelSize = 1.0 / Height;
			// Starting from the opposite of the first label's selection state forces a colour
			// upload on the first pass.
			bool ss = !texts[0].Selected;
			IText3DEnumerator it = texts.GetEnumerator();
			while(it.MoveNext()) {
				Text3D text = it.Current;
				Vector3 pos = null;
				if(text .Selected != ss) {
					Color4 col = (text.Selected) ? new Color4(SnapPointHiliteColor) : new Color4(SnapPointColor);
					// The shader expects alpha as opacity, while the colour's alpha is inverted
					// relative to that. For example, 0.3 becomes 0.7.
					col.a = 1.0 - col.a;
					SupplyColor(ShaderIndex, LN.L(19713), col);
					ss = text.Selected;
				}
				if(text.Node1 != null)
					if(text.Node1.Visible) {
						Vector3 textpos = new Vector3(text.Position1);
						textpos.Transform(text.Node1.WorldTransform.Matrix);
						pos = new Vector3(textpos);
						textpos.Transform(ViewM);
						string txt = text.Label;
						Gl.glMatrixMode(Gl.GL_MODELVIEW);
						Gl.glPushMatrix();
						Vector3 trp = new Vector3(pos);
						trp.Transform(ViewM);
						double scale = GetDistanceToCam(trp, ProM);
						// Dividing by the camera distance cancels perspective, so a label 10 units
						// away is drawn at the same size as one 2 units away.
						trp *= 1.0 / scale;
						// PixelSize is the fraction of the viewport height per pixel. With Height
						// 600 and HeightPixel 12, the label's scale is 0.02.
						double ResX = PixelSize * text.HeightPixel;
						double ResY = PixelSize * text.HeightPixel; ;
						Gl.glTranslated(trp.x, trp.y, trp.z-0.05);				// element moves in screen plane and is lifted towards camera
						Gl.glScaled(ResX, ResY, 1.0);
						RenderText(txt);									// Text-rendering function
						Gl.glPopMatrix();
					}
			}
			if(SnapPointTransparency > 0.05) {
				Gl.glDisable(Gl.GL_BLEND);
			}
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPopMatrix();
			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();

		}





		/// <summary>
		/// Renders Lines from the Collection
		/// </summary>
		/// <param name="objects">Scene graph holding the coloured lines</param>
		private void RenderLines(ISceneGraph objects, ref bool UseShader) {
			int ShaderIndex = GB;
			if(!UseShader) {
				ShaderIndex = LoadShader(ref GB, gg, hg, ref gf, ref YL);
				Gl.glUseProgram(ShaderIndex);
				UseShader = true;
			}
			bool bOnTop = false;
			float linewidth = 1.0f;
			System.Drawing.Color currcol = System.Drawing.Color.FromArgb(255, 255, 255, 255);
			bool bColorSet = false;
			bool bSelected = false;
			Gl.glBegin(Gl.GL_LINES);
			IColoredLine3Enumerator line = objects.Lines3D.GetEnumerator();
			while(line.MoveNext()) {
				ColoredLine3 actLine = line.Current;
				// A selected line always breaks the current batch, because selection uses a fixed
				// width of 3. Width and stay-on-top can only change between glBegin and glEnd
				// blocks.
				if((bOnTop != actLine.StayOnTop) || (Math.Abs(actLine.Width - linewidth)>0.00001f) || actLine.Selected || bSelected) {
					Gl.glEnd();										// flush current state if ontop value changes
					bOnTop = actLine.StayOnTop;
					bSelected = actLine.Selected;
					linewidth = actLine.Width;
					if(bOnTop) 
						Gl.glDisable(Gl.GL_DEPTH_TEST);				// no depth test for lines which should 'stay on top'
					else 
						Gl.glEnable(Gl.GL_DEPTH_TEST);				// ontop off
					if(actLine.Selected) {
						Gl.glLineWidth(3);												// highlight thick
					} else {
						Gl.glLineWidth(actLine.Width);
					}
					Gl.glBegin(Gl.GL_LINES);							// start new GL_Lines section.
				}
				System.Drawing.Color tmpcol;
				if(actLine.Selected) actLine.SelectedColor.CopyValuesTo(out tmpcol);	// if selected - use another color
				else actLine.Color.CopyValuesTo(out tmpcol);				// check if having same color as preceeding
				// Colour is also uniform per batch, so a colour change closes the pending GL_LINES
				// block first.
				if(tmpcol != currcol || !bColorSet) {										// if not, flush pending gl_lines, set new
					Gl.glEnd();												// color and start a new gl_lines section
					SupplyColor(ShaderIndex, LN.L(19713), new Color4(tmpcol));
					currcol = tmpcol;
					bColorSet = true;
					Gl.glBegin(Gl.GL_LINES);
				}
				Vector3 P1 = actLine.Line.p1.Transformed(actLine.ParentNode.WorldTransform.Matrix);			// lines can be endless or just a
				Vector3 P2 = actLine.Line.p2.Transformed(actLine.ParentNode.WorldTransform.Matrix);
				if(actLine.Endless) {
					// An endless line is drawn as 10000 times its own length in both directions
					// from P1. Its visible extent therefore depends on the length of the p1 to p2
					// segment.
					Vector3 Dir = (P2-P1) * 10000;
					Vector3 PX = P1 + Dir;
					Vector3 PY = P1 - Dir;
					Gl.glVertex3d(PX.x, PX.y, PX.z);
					Gl.glVertex3d(PY.x, PY.y, PY.z);
				} else {
					Gl.glVertex3d(P1.x, P1.y, P1.z);								// line segment : the majority
					Gl.glVertex3d(P2.x, P2.y, P2.z);
				}
			}  // The while loop
			Gl.glEnd();
			// Depth testing is restored if the last batch had it disabled, so later passes see the
			// default state.
			if(bOnTop) Gl.glEnable(Gl.GL_DEPTH_TEST);
		} // End RenderLines




		/// <summary>
		/// Renders Vertex und Face Normals as separate lines.
		/// </summary>
		/// <param name="showVN">Controls rendering of Vertex Normals</param>
		/// <param name="showFN">Controls rendering of Face Normals</param>
		private void RenderNormals(bool showVN, bool showFN, ref bool UseShader) {
			int ShaderIndex = GB;
			if(!UseShader) {
				ShaderIndex = LoadShader(ref GB, gg, hg, ref gf, ref YL);
				Gl.glUseProgram(ShaderIndex);
				UseShader = true;
			}
			IDisplayListEnumerator tsl = fv.GetEnumerator();
			while(tsl.MoveNext()) {
				IDisplayList tslList = tsl.Current;
				IBounds bnd = tslList.SceneNode.WorldBounds;
				// Normals are drawn at 1/60 of the bounding-box diagonal. With a diagonal of 120,
				// they are 2 units long.
				double Normallength = bnd.BoxMax.GetDistanceTo(bnd.BoxMin) / 60.0;
				Matrix4 TriagSetMatrix = tslList.SceneNode.WorldTransform.Matrix;
				// The translation row is zeroed before inversion so that only the linear part
				// feeds the inverse-transpose. The inverse-transpose keeps normals perpendicular
				// under non-uniform scaling.
				Matrix4 INV = new Matrix4(TriagSetMatrix); INV[3, 0] = 0.0; INV[3, 1] = 0.0; INV[3, 2] = 0.0;
				INV = INV.Inverse();
				Matrix4 NormalMap = INV.Transposed();
				Vector3 v1 = new Vector3();
				Vector3 nv = new Vector3();
				Vector3 v2 = new Vector3();
				if(showVN) {
					SupplyColor(ShaderIndex, LN.L(19713), new Color4(0, 1.0, 0));		// vertex normals in green
					Gl.glBegin(Gl.GL_LINES);
					for(int i=0;i<tslList.VertexCount;i++) {
						tslList.GetVertex(i, v1);					// get vertex
						tslList.GetNormal(i, nv);					// get normal
						v1.Transform(TriagSetMatrix);				// transform both
						nv.Transform(NormalMap);
						// Renormalising is required because scaling in the world matrix changes
						// the normal's length.
						double nLen = nv.Normalize();					// normalize vector after transformation
						Gl.glVertex3d(v1.x, v1.y, v1.z);
						Gl.glVertex3d(v1.x + nv.x*Normallength, v1.y + nv.y*Normallength, v1.z + nv.z*Normallength);
					}
					Gl.glEnd();
				}
				if(showFN) {
					SupplyColor(ShaderIndex, LN.L(19713), new Color4(1.0, 0, 0));	// face normals in red
					Gl.glBegin(Gl.GL_LINES);
					for(int i=0;i<tslList.FaceCount;i++) {
						int o1 = 0, o2 = 0, o3 = 0;
						tslList.GetFace(i, ref o1, ref o2, ref o3);					// get face
						// v1 accumulates the three vertices and is then divided by 3, which places
						// the face normal at the triangle centroid.
						tslList.GetVertex(o1, v1); tslList.GetVertex(o2, v2); v1.Translate(v2);		
						tslList.GetVertex(o3, v2); v1.Translate(v2);
						v1.x /= 3.0; v1.y /= 3.0; v1.z /= 3.0;
						v1.Transform(TriagSetMatrix);							// transform both to begin of normal
						nv.CopyValuesFrom(tslList.FaceNormals[i]);				// dont'forget we are working with the same, never cleared object so we must copy data.
						nv.Transform(NormalMap);
						double vnLen = nv.Normalize();							// normalize vector after transformation
						Gl.glVertex3d(v1.x, v1.y, v1.z);
						Gl.glVertex3d(v1.x + nv.x*Normallength, v1.y + nv.y*Normallength, v1.z + nv.z*Normallength);
					}
					Gl.glEnd();
				}
			}  // The while()
		} // End RenderNormals




		/// <summary>
		/// Renders Snap Points from the Collection
		/// </summary>
		/// <param name="objects">Scene graph holding the objects with snap points</param>
		private void RenderSnapPoints(ISceneGraph objects, ref bool UseShader) {
			Matrix4 ProM = GetCurrentProjectionTransform();
			// ix and KR are rebuilt on every call. KR stays -1 when no snap point matches
			// HilitedSnapPoint, so no marker is highlighted.
			ix.Clear();
			KR = -1;
			int index = 0;
			ISceneNodeEnumerator sn = objects.ObjectsWithSnapPoints.GetEnumerator();
			while(sn.MoveNext()) {
				ISceneNode no = sn.Current;											// get next Scene Node...
				IVector3Enumerator sp = no.SnapPoints.GetEnumerator();
				while(sp.MoveNext()) {
					Vector3 pos = sp.Current;
					// The index counts points across all nodes in enumeration order. It must match
					// the order in which ix is filled and later drawn.
					if(pos == HilitedSnapPoint) KR = index;
					index++;
					Vector3 v = new Vector3(pos);									// calculate the 
					v.Transform(no.WorldTransform.Matrix);
					v.Transform(GetCurrentViewTransform());
					double w = GetDistanceToCam(v, ProM);
					// The camera distance is stored as w. Drawing with glVertex4d(x,y,z,w) under
					// identity matrices then divides by w in hardware instead of per-vertex matrix
					// maths.
					Vector4 s = new Vector4(v.x, v.y, v.z, w);						// renderSnapPoints can use this
					ix.Add(s);
				}
			}
			if(ix.Count == 0) return;
			int ShaderIndex = GB;
			if(!UseShader) {
				ShaderIndex = LoadShader(ref GB, gg, hg, ref gf, ref YL);
				Gl.glUseProgram(ShaderIndex);
				UseShader = true;
			}
			if(KR == 0) {
				Color4 hlCol = new Color4(SnapPointHiliteColor);
				hlCol.a = 1.0 - hlCol.a;
				SupplyColor(ShaderIndex, LN.L(19713), hlCol);
			} else {
				Color4 spCol = new Color4(SnapPointColor);
				spCol.a = 1.0 - spCol.a;
				SupplyColor(ShaderIndex, LN.L(19713), spCol);
			}
			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();									// orthogonal approximation of final projection
			if(SnapPointTransparency > 0.05) {
				Gl.glEnable(Gl.GL_BLEND);
				Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA);
			}
			double PixelSize = 1.0 / Height * SnapPointRadius;
			// X is scaled by Height/Width so that markers stay round on non-square viewports.
			double PixelSizeY = PixelSize * ((double)Height / (double)Width);
			// The fan uses SnapPointRadius/2 segments, at least three, so a radius below 2 still
			// gives a valid angle step.
			int iRadiusHalf = Math.Max((int)(SnapPointRadius / 2), 3);
			int ns = 0;
			bool ss = false;
			foreach(Vector4 s in ix) {
				if(ns == KR) {
					Color4 hlCol = new Color4(SnapPointHiliteColor);
					hlCol.a = 1.0 - hlCol.a;
					SupplyColor(ShaderIndex, LN.L(19713), hlCol);
					ss = true;
				} else {
					// The base colour is re-supplied only right after the highlighted marker.
					// Otherwise the colour set before the loop is still current.
					if(ss) {
						Color4 spCol = new Color4(SnapPointColor);
						spCol.a = 1.0 - spCol.a;
						SupplyColor(ShaderIndex, LN.L(19713), spCol);
					}
				}
				ns++;
				// Offsets are multiplied by w so that the later divide by w leaves a constant
				// on-screen radius.
				double dx = s.w * PixelSizeY;						// size snap point depending on it's
				double dy = s.w * PixelSize;						// target distance..getting rid of the rather
				Gl.glBegin(Gl.GL_TRIANGLE_FAN);						// expensive matrix mult; saves around 5% for snap point scenes!
				Gl.glVertex4d(s.x, s.y, s.z, s.w);
				for(int i = 0;i<=iRadiusHalf;i++) {
					double th = i * MathEX.TWO_PI / iRadiusHalf;
					double ct = Math.Cos(th); double st = Math.Sin(th);
					Gl.glVertex4d(s.x + dx*ct, s.y + dy*st, s.z, s.w);
				}
				Gl.glEnd();
			}
			if(SnapPointTransparency > 0.05) {
				Gl.glDisable(Gl.GL_BLEND);
			}
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPopMatrix();
			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();
		}

	}
}
