/*
 * Draws a rubber-band preview of the selected objects mirrored by a ToolMirrow, using XOR lines on
 * a GDI surface. On the first call Draw fills Lines3D with world-space outlines: twelve
 * bounding-box edges for each constructional element, or closed polygon edges for other objects in
 * a 2D view. Every call then mirrors those cached lines with a matrix built from the current
 * cursor point, projects them to device pixels and draws each distinct pixel segment once.
 */
#region Using directives

using System;
using System.Drawing;

using Brivelin.CyMath;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.Tools;
using Brivelin.MeltaBex.Public;

#endregion

namespace Brivelin.CyCore.Cursors
{
	public class CursorMirrow : CursorBaseObject
	{
		private double L;
		private Vector3 ame = new Vector3(0, 0, 0);
		
		public CursorMirrow(Tool tool, BaseObject baseObject, Vector3 refPoint) : base(tool, baseObject, refPoint) {}
		public CursorMirrow(Tool tool, BaseObjectCollList baseObjects, Vector3 refPoint) : base(tool, baseObjects, refPoint) {}

		#region Draw sub functions

		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			// The XOR helper is disposed when the block ends, so all drawing happens inside it.
			using (Cursor.GdiXorDrawing gdixor = new Cursor.GdiXorDrawing(graphics, lineWidth, lineColor))
			{
				Point pointDC = viewMap.WCtoDC(point);

				// If the tool is not a ToolMirrow, nothing is drawn.
				ToolMirrow toolMirrow = tool as ToolMirrow;
				if (toolMirrow != null)
				{
					// The matrix depends on the cursor point, so it is rebuilt on every call while
					// the outlines stay cached.
					Matrix4 MirrowMatrix = toolMirrow.GetMirrowMatrix(point);

					// Outlines are collected only while Lines3D is empty, so later calls reuse
					// them.
					if (Lines3D.Count == 0)
					{
						foreach(BaseObject baseObj in baseObjects)
						{
							if (baseObj is BConstructionalElement)
							{
								BConstructionalElement bConstElem = (baseObj as BConstructionalElement);
								ISceneNode node = bConstElem.GetVisualizationObject();
								if (node != null)
								{
									IBounds bounds = node.WorldBounds;
									Vector3 v1 = bounds.BoxMin;
									Vector3 v2 = bounds.BoxMax;

									// Four bottom edges at BoxMin.z, then four top edges at
									// BoxMax.z, then the four vertical edges.
									int drawing_1 = Lines3D.Add(new Line3(v1.x, v1.y, v1.z, v2.x, v1.y, v1.z));
									int drawing_2 = Lines3D.Add(new Line3(v2.x, v1.y, v1.z, v2.x, v2.y, v1.z));
									Lines3D.Add(new Line3(v2.x, v2.y, v1.z, v1.x, v2.y, v1.z));
									int drawing_4 = Lines3D.Add(new Line3(v1.x, v2.y, v1.z, v1.x, v1.y, v1.z));

									int drawing_5 = Lines3D.Add(new Line3(v1.x, v1.y, v2.z, v2.x, v1.y, v2.z));
									int drawing_6 = Lines3D.Add(new Line3(v2.x, v1.y, v2.z, v2.x, v2.y, v2.z));
									Lines3D.Add(new Line3(v2.x, v2.y, v2.z, v1.x, v2.y, v2.z));
									int drawing_8 = Lines3D.Add(new Line3(v1.x, v2.y, v2.z, v1.x, v1.y, v2.z));

									Lines3D.Add(new Line3(v1.x, v1.y, v2.z, v1.x, v1.y, v1.z));
									int drawing_b = Lines3D.Add(new Line3(v2.x, v2.y, v2.z, v2.x, v2.y, v1.z));
									int drawing_c = Lines3D.Add(new Line3(v2.x, v1.y, v2.z, v2.x, v1.y, v1.z));
									Lines3D.Add(new Line3(v1.x, v2.y, v2.z, v1.x, v2.y, v1.z));
								}
							}
							else
								if (viewMap is ViewMap2D)
								{
									Poly2 pol2 = baseObj.GetPoly2D((ViewMan2D)viewMap.ViewMan);
									for (int i = 0; i < pol2.PointCount; i++)
									{
										int j = i+1;
										// Wrapping j to 0 closes the polygon: with 4 points, i = 3
										// joins point 3 back to point 0.
										if (j >= pol2.PointCount) j = 0;
										Vector3 v1 = (viewMap as ViewMap2D).ViewManCtoWorldC( pol2.Points[i] );
										Vector3 v2 = (viewMap as ViewMap2D).ViewManCtoWorldC( pol2.Points[  j] );
										int drawing = Lines3D.Add(new Line3(v1.x, v1.y, v1.z, v2.x, v2.y, v2.z));
									} 
								}
						}
					}

					LinePixList drawnLines = new LinePixList();
					foreach (Line3 l in Lines3D)
					{
						Vector3 v1 = l.p1.Transformed(MirrowMatrix);
						Vector3 v2 = l.p2.Transformed(MirrowMatrix);
						Point p1 = viewMap.WCtoDC(v1);
						Point p2 = viewMap.WCtoDC(v2);
						LinePix clip = new LinePix(p1.X, p1.Y, p2.X, p2.Y);

						// Segments with equal pixel endpoints are kept once, since XOR drawing the
						// same line twice would erase it.
						bool isInList = false;
						foreach (LinePix l2 in drawnLines) 
						{isInList = l2.Equals(clip);  if (isInList) break;}
						if (!isInList)
							drawnLines.Add(clip);
					}

					foreach (LinePix a in drawnLines)
					{
						gdixor.DrawLine(a.p1, a.p2);				
					}
				}
			}
		}


		/// <summary>
		/// Draws nothing in 3D views.
		/// </summary>
		public override void Draw3D (IViewMapGeo viewMap, Vector3 point)
		{
		}

		#endregion
	}
}
