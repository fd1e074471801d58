/*
 * Moves selected vertices of drawing elements by a translation picked in a graphics view. Clicked
 * points are collected by count: in pointFree mode the first click builds a tiny square, and in
 * the other modes three clicks build a parallelogram, both into chooseRect. ChangeHittedObjects
 * then gathers resizable objects of the allowed types that have a vertex inside that polygon, and
 * ShowHittedObjects highlights them. The next click is the drag base, mouse moves update
 * translation through UpdateTranslation, and the final click (or Finish) runs DoTransformation.
 * DoTransformation calls TransformObject for each hit object and passes old and new polygons to
 * document.ResizeObjects in one call.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Brivelin.MeltaBex;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics3D;
using Brivelin.PrilaZo;
using Infragistics.Win.UltraWinTabControl;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Cursor = Brivelin.CyCore.Cursors.Cursor;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
	public class ExtendPsiDetailTool : ToolRectangle
	{
		/// <summary>
		/// pointFree has its own branch in TransferPoint, OnMouseMove and UpdateTranslation, and
		/// every other value takes the branch that reads the base point at index 3.
		/// </summary>
		public enum ePsiDetailExtendType
		{
			rectFree = 0,
			pointsInSlope = 1,
			pointFree = 2,
		}

		/// <summary>
		/// Chooses which element types can be hit; boundaryAndUValues leaves out both super element
		/// types.
		/// </summary>
		public enum ePsiDetailHandleType
		{
			all = 0,
			boundaryAndUValues = 1,
		}
		#region Private inner classes
		/// <summary>
		/// Per-vertex marker stored in a point's Tag while stretching: inside records whether the
		/// vertex lies in chooseRect, and trans records that it was already translated, so a vertex
		/// shared by two inside edges is moved only once.
		/// </summary>
		private class VV
		{
			public bool inside;
			public bool trans;
			public VV(bool inside)
			{
				this.inside = inside;
			}
		}
		#endregion
		#region Private member variables

		private readonly bool showOptionsControl;
		private readonly ePsiDetailExtendType extendType;
		/// <summary>
		/// Filled by ChangeHittedObjects, highlighted by ShowHittedObjects and cleared after every
		/// DoTransformation.
		/// </summary>
		private readonly BaseObjectCollList hittedObjects = new BaseObjectCollList();
		private readonly Poly3 chooseRect = new Poly3();
		/// <summary>
		/// Offset applied to the selected vertices; UpdateTranslation always sets z to 0.
		/// </summary>
		private readonly Vector3 translation = new Vector3();
		private double linearHitTolerance;

		private readonly TypeList hittedTypes;
		#endregion
		#region Construction
		/// <summary>Initialisiert ein neues ExtendPsiDetailTool-Objekt.</summary>
		public ExtendPsiDetailTool(IViewMap viewMap, Document doc, BFoil foil, string undoText, Cursor cursor, Tool.ExclusiveMode exclusiveMode, int nPoints,
			RectType rectType, bool showOptionsControl, ePsiDetailExtendType extendType, ePsiDetailHandleType typeOfTypes)
			: base(doc, foil, undoText, cursor, exclusiveMode, nPoints, rectType)
		{
			// Overrides the exclusive mode given to the base constructor, so the tool always runs
			// non-exclusive.
			this.exclusivityMode = Tool.ExclusiveMode.nonExclusive;
			this.extendType = extendType;
			if (typeOfTypes == ePsiDetailHandleType.all)
			{
				hittedTypes = new TypeList();
				hittedTypes.Add(typeof(SuperElementPoly));
				hittedTypes.Add(typeof(SuperElementRect));
				hittedTypes.Add(typeof(BoundaryElement));
				hittedTypes.Add(typeof(UValueSectionElement));
			}
			else
			{
				hittedTypes = new TypeList();
				hittedTypes.Add(typeof(BoundaryElement));
				hittedTypes.Add(typeof(UValueSectionElement));
			}
			this.showOptionsControl = showOptionsControl;
			// A null cursor argument falls back to the default cursor.
			if (cursor == null) CreateDefaultCursor(false);
			// The start view map supplies the foil whose objects are hit-tested and the document
			// whose selection ResetOptions clears.
			this.startViewMap = viewMap;
		}
		#endregion

		#region Public properties
		public ePsiDetailExtendType ExtendType
		{
			get
			{
				return extendType;
			}
		}

		public BaseObjectCollList HittedObjects
		{
			get
			{
				return hittedObjects;
			}
		}

		public Poly3 ChooseRect
		{
			get
			{
				return chooseRect;
			}
		}

		public Vector3 Translation
		{
			get
			{
				return translation;
			}
		}

		#endregion

		#region Public methods
		/// <summary>Setzt den Status-Text.</summary>
		public override void SetStatusbarText()
		{
			// From the third point on, the status bar shows the current point, each coordinate
			// rounded to two decimals.
			if (Count > 2)
			{
				Application.StatusbarText = string.Format(Constants.CysIdFoilAction, ResourceHelper.GetString(Constants.CysIdScalingAction), Util.Round(CurrentPoint.x, 2), Util.Round(CurrentPoint.y, 2), Util.Round(CurrentPoint.z, 2));
				return;
			}
			base.SetStatusbarText();
		}

		public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
		{
			base.ModifyCursorOnReplace(viewMap);
		}
		/// <summary>
		/// Clears the selection polygon and the document selection; errors are only logged, so a
		/// failed reset never aborts the tool.
		/// </summary>
		private void ResetOptions()
		{
			try
			{
				chooseRect.Points.Clear();
				startViewMap.View.Document.SelectObjects(null, true);
			}
			catch (Exception x)
			{
				Logging.Log(this, "ExtendPsiDetailTool-", x, LoggingType.ExceptionCaught);
			}
		}
		/// <summary>Übergibt einen Punkt an das DynamicTool-Objekt.</summary>
		protected override Tool.Result TransferPoint(Vector3 point)
		{
			// Points from a view manager that is not graphical are ignored and are not passed to
			// the base tool.
			if (!(startViewMap.ViewMan is ViewManGraphics)) return Tool.Result.normal;

			var result = base.TransferPoint(point);
			try
			{
				if (extendType == ePsiDetailExtendType.pointFree)
				{
					if (Count == 1)
					{
						// Ersten Punkt
						double diff = 0.005;
						Vector3 p1 = new Vector3(Points[0]);

						chooseRect.Points.Clear();
						chooseRect.Points.Add(new Vector3(p1.x - diff, p1.y - diff, p1.z));
						chooseRect.Points.Add(new Vector3(p1.x + diff, p1.y - diff, p1.z));
						chooseRect.Points.Add(new Vector3(p1.x + diff, p1.y + diff, p1.z));
						chooseRect.Points.Add(new Vector3(p1.x - diff, p1.y + diff, p1.z));
						result = Tool.Result.normal;

						ChangeHittedObjects();
						// With nothing hit the tool finishes and returns at once, so the
						// second-point step below is never reached.
						if (hittedObjects.Count == 0)
						{
							result = Tool.Result.finished;
							ResetOptions();
							return result;
						}
						ShowHittedObjects(true);
						if (showOptionsControl) optionsControl = new ExtendPsiDetailOptionsControl(this, false, false, true);
						CreateCursorChoosePoly();
						// Seeds the translation with the click point; mouse moves replace it with
						// the offset from this base point.
						translation.CopyValuesFrom(point);
					}
					if (Count == 2)
					{
						// Transformations-Punkt!
						DoTransformation();
						// DoTransformation has already cleared Points and Count, so the next click
						// starts a new selection.
						ResetOptions();
					}
				}
				else // is pointsInSlope
				{
					// Points 0 and 1 give one edge and point 2 the opposite side; the fourth
					// corner is point 2 moved by the edge length along the direction from point 1
					// to point 0. For example, (4,0), (0,0), (0,2) gives direction (1,0), length 4
					// and a fourth corner of (4,2).
					if (Count == 3)
					{
						chooseRect.Points.Clear(); // get clean list from tool-points
						chooseRect.Points.AddRange(Points);
						Vector2 vecDir2 = (new Vector2(Points[0] - Points[1])).Normalized();
						Vector2 p3 = new Vector2(Points[2]);
						chooseRect.Points.Add(new Vector3(p3.AddedToPoint(Points[0].GetDistanceTo(Points[1]), vecDir2), Points[2].z));
						result = Tool.Result.normal;

						ChangeHittedObjects();
						if (hittedObjects.Count == 0)
						{
							result = Tool.Result.finished;
							ResetOptions();
						}
					}
					// The fourth click is the drag base; UpdateTranslation measures from
					// Points[3].
					if (Count == 4)
					{
						// Show to change objects
						ShowHittedObjects(true);
						if (showOptionsControl) optionsControl = new ExtendPsiDetailOptionsControl(this, false, false, true);
						CreateCursorChoosePoly();
						translation.CopyValuesFrom(point);
					}
					if (Count == 5)
					{
						// Transformations-Punkt!
						DoTransformation();
						result = Tool.Result.finished;

						ResetOptions();
					}
				}
			}
			catch (BaseException)
			{
			}
			catch (Exception x)
			{
				Logging.Log(this, "ExtendPsiDetailTool/TransferPoint", x, LoggingType.ExceptionCaught);
			}

			return result;
		}

		public override Tool.Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
		{
			var result = base.OnMouseMove(sender, e, viewMap);
			if (extendType == ePsiDetailExtendType.pointFree)
			{
				// No live update until the base point exists; after that the options control shows
				// the current dx, dy and dz.
				if ((Count <= 0) || (Points[0] == null)) return result;
				UpdateTranslation(CurrentPoint);
				if (optionsControl != null)
				{
					var options = optionsControl as ExtendPsiDetailOptionsControl;
					if (options != null)
					{
						options.CurrentDX = translation.x;
						options.CurrentDY = translation.y;
						options.CurrentDZ = translation.z;
					}
				}
			}
			else
			{
				if ((Count <= 3) || (Points[3] == null)) return result;
				UpdateTranslation(CurrentPoint);
				if (optionsControl != null)
				{
					var options = optionsControl as ExtendPsiDetailOptionsControl;
					if (options != null)
					{
						options.CurrentDX = translation.x;
						options.CurrentDY = translation.y;
						options.CurrentDZ = translation.z;
					}
				}
			}

			return result;
		}

		public override Tool.Result Finish(bool aborted)
		{
			var result = base.Finish(aborted);
			// A normal finish applies the pending move, and an abort only removes the
			// highlighting.
			if ((!aborted) && (result == Tool.Result.finished)) DoTransformation();
			if (aborted) ShowHittedObjects(false);
			return result;
		}
		#endregion

		/// <summary>
		/// Returns false to skip an object. On true, polyBo holds a copy of the current geometry
		/// and transPoly the new geometry for the resize event.
		/// </summary>
		internal bool TransformObject(BaseObject bo, ref Poly3 polyBo, ref Poly3 transPoly)
		{
			var doo = bo as IResizableObject;
			if (doo == null) return false;
			var iGeo = doo.ResizeData;
			if (iGeo == null) return false;

			// Poly ist bei allen Applikations-Elementen anzutreffen !

			if (!(iGeo is Poly3)) return false;
			// A U-value section is not stretched vertex by vertex: its first vertex inside
			// chooseRect picks which end is moved, and the arrow is rebuilt for the new end
			// points.
			if (bo is UValueSectionElement)
			{
				polyBo = new Poly3(iGeo as Poly3);
				Vector3 hitPos = null;
				for (int i = 0; i < polyBo.PointCount; i++)
				{
					var p = polyBo.Points[i];
					if (chooseRect.IsPointInside(p, true, true))
					{
						hitPos = new Vector3(polyBo.Points[i]);
						break;
					}
				}
				if (hitPos == null) return false;
				var uvalue = (UValueSectionElement)bo;
				double ratio = 0;
				if (Vector3.PlumbPoint(hitPos, uvalue.StartPoint, uvalue.EndPoint, ref ratio) == null) return false;
				// After negation, a ratio below 0.0001 moves the start point, and any other ratio
				// moves the end point.
				ratio *= -1;

				// Luftschicht verschieben 
				Vector3 lVec = uvalue.EndPoint - uvalue.StartPoint;
				// A section shorter than 0.001 has no usable direction to normalise, so the object
				// is skipped.
				double lDist = lVec.Length; if (lDist < 0.001) return false;
				lVec *= (1.0 / lDist);
				// The section's Offs value is removed again along its direction: subtracted at the
				// start, added at the end.
				Vector3 sub = lVec * uvalue.UValProps.Offs;
				Vector3 newP1 = new Vector3(uvalue.StartPoint);
				Vector3 newP2 = new Vector3(uvalue.EndPoint);

				if (ratio < 0.0001)
				{
					newP1.Translate(translation);
					newP1 -= sub;
					Vector3 plumb = Vector3.PlumbPoint(newP1, uvalue.StartPoint, uvalue.EndPoint, ref ratio);
					if (plumb == null) return false;
					// The untouched end keeps its offset from the foot of the moved end on the old
					// line. The section therefore stays parallel, is shifted sideways by the
					// perpendicular part of the move and is lengthened or shortened by the part
					// along the line.
					Vector3 fd = newP2 - plumb;
					newP2 = newP1 + fd;
				}
				else
				{
					newP2.Translate(translation);
					newP2 += sub;
					Vector3 plumb = Vector3.PlumbPoint(newP2, uvalue.StartPoint, uvalue.EndPoint, ref ratio);
					if (plumb == null) return false;
					Vector3 fd = newP1 - plumb;
					newP1 = newP2 + fd;
				}
				double actDist = newP1.GetDistanceTo(newP2);

				#region Wenn die Länge zu gering ist, dann nichts machen
				// A section under 0.01 long is left unchanged.
				if (actDist < 0.01) return false;
				#endregion

				// The arrow is generated at the origin for the new length and then placed by the
				// frame running from newP1 to newP2.
				Matrix4 transMatrix = new Matrix4(Matrix34.FromTwoPoints(newP1, newP2));
				Poly2 arrow = uvalue.UValProps.GetArrowPolyLocationZero(actDist);
				arrow.Transform(transMatrix);
				transPoly = new Poly3(arrow);

				//Neue Punkte müssen in den untransformierten Poly gelegt werden

				transPoly.Points[0].Tag = newP1;
				transPoly.Points[1].Tag = newP2;
				polyBo.Points[0].Tag = new Vector3(uvalue.StartPoint);
				polyBo.Points[1].Tag = new Vector3(uvalue.EndPoint);

				return true;
			}

			// andere Elemente
			polyBo = new Poly3(iGeo as Poly3);
			transPoly = new Poly3(polyBo);

			// Only pointsInSlope stretches edges; rectFree falls through to the point method
			// below.
			if (extendType == ePsiDetailExtendType.pointsInSlope)
			{
				// analsye operation - point-in-slope
				for (int i = 0; i < transPoly.PointCount; i++)
				{
					var p = transPoly.Points[i];
					if (chooseRect.IsPointInside(p, true, true)) p.Tag = new VV(true);
					else p.Tag = new VV(false);
				}
				// cover methode
				for (int i = 0; i < transPoly.PointCount; i++)
				{
					// Neighbour indices wrap around: with 4 points and i = 3, P1 = 2, P3 = 0 and
					// P4 = 1.
					int P1 = i - 1; if (P1 < 0) P1 = transPoly.PointCount - 1;
					int P3 = (i + 1) % transPoly.PointCount;
					int P4 = (i + 2) % transPoly.PointCount;

					Vector3 V1 = transPoly.Points[P1], V2 = transPoly.Points[i], V3 = transPoly.Points[P3], V4 = transPoly.Points[P4];
					Vector3 V1t = polyBo.Points[P1], V2t = polyBo.Points[i], V3t = polyBo.Points[P3], V4t = polyBo.Points[P4];

					var V1v = (VV)V1.Tag;
					var V2v = (VV)V2.Tag;
					var V3v = (VV)V3.Tag;
					var V4v = (VV)V4.Tag;

					// Only edges with both ends inside are changed. If the neighbouring vertices
					// are inside too, the edge is just translated. Otherwise its moved line is
					// intersected with the original adjacent edge, so that edge keeps its slope;
					// parallel lines fall back to plain translation.
					if (V2v.inside && V3v.inside)
					{
						// Grunde: TRUE , TRUE
						if (V1v.inside && V4v.inside)
						{
							if (!V2v.trans) { V2.Translate(translation); V2v.trans = true; }
							if (!V3v.trans) { V3.Translate(translation); V3v.trans = true; }
							continue;
						}
						// The line is built from untransformed copies, so vertices already changed
						// in transPoly do not affect later edges.
						var l11 = new Line3(V2t.Clone() as Vector3, V3t.Clone() as Vector3);
						l11.Translate(translation);

						if (!V1v.inside)
						{
							var l12 = new Line3(V1t.Clone() as Vector3, V2t.Clone() as Vector3);
							var inter = l11.Intersection(l12);
							if (inter.IsIntersecting) V2.CopyValuesFrom(inter.Intersection3);
							else { if (!V2v.trans) V2.Translate(translation); } // kein Schnitt
						}
						if (!V4v.inside)
						{

							var l22 = new Line3(V3t.Clone() as Vector3, V4t.Clone() as Vector3);
							var inter = l11.Intersection(l22);
							if (inter.IsIntersecting) V3.CopyValuesFrom(inter.Intersection3);
							else { if (!V3v.trans) V3.Translate(translation); } // kein Schnitt
						}
						continue;
					}
				}
				return true;
			}// is pointinslope

			// Punkt-Methode
			for (int i = 0; i < polyBo.PointCount; i++)
			{
				var p = polyBo.Points[i];
				if (chooseRect.IsPointInside(p, true, true)) transPoly.Points[i].Translate(translation);
			}
			return true;
		}

		private void DoTransformation()
		{
			// While the undo manager has a current entry, nothing is resized; the highlighting and
			// the points are reset so the tool starts over.
			if (document.DocUndoManager.CurrentEntry != null)
			{
				// Visualizer zurücksetzen
				ShowHittedObjects(false);

				// cleare die verwendete Liste
				hittedObjects.Clear();

				// UI aktuallisieren
				this.Points.Clear();
				this.Count = 0;
				CreateCursorChoosePoly();
				return;
			}
			// View managers are disabled during the update and re-enabled only if this call
			// disabled them.
			bool f = document.DisableAllViewMans(ViewManEnableToggleFlags.applicationLockedByUpdate);
			try
			{
				var transformedBaseObjects = new BaseObjectCollList();
				var eventArgs = new List<BaseObjectEventDataResized>();
				foreach (BaseObject droppedObject in hittedObjects)
				{
					Poly3 initPolyBo = null;
					Poly3 transPoly = null;
					if (TransformObject(droppedObject, ref initPolyBo, ref transPoly))
					{
						transformedBaseObjects.Add(droppedObject);
						eventArgs.Add(new BaseObjectEventDataResized(initPolyBo, transPoly));
					}
				}

				// All changed objects are resized in one call, each paired with its old and new
				// polygon.
				document.ResizeObjects(transformedBaseObjects, eventArgs, true);

			}
			finally
			{
				ShowHittedObjects(false);
				hittedObjects.Clear();

				// UI aktuallisieren
				this.Points.Clear();
				this.Count = 0;
				CreateCursorChoosePoly();
				if (f) document.EnableAllViewMans(true);
			}
		}
		private void ChangeHittedObjects()
		{
			// Fewer than three points form no polygon, and the previous hit list is kept.
			if (chooseRect == null || chooseRect.PointCount <= 2)
			{
				return;
			}
			hittedObjects.Clear();
			// An object is added at most once, as soon as any of its vertices lies inside
			// chooseRect. It must be of a listed type, resizable, allowed to resize and have
			// polygon geometry.
			foreach (BaseObject foilObject in ((BGroup)startViewMap.ViewFoil).BaseObjectList)
				if (hittedTypes.Contains(foilObject.GetType()))
				{
					var doo = foilObject as IResizableObject;
					if (doo != null)
					{
						if (doo.CanDoModification(ResizeModifications.resize) == true)
						{
							var iGeo = doo.ResizeData;
							if (iGeo != null)
							{
								var polyBo = iGeo as Poly3;
								if (polyBo != null)
								{
									foreach (Vector3 pos in polyBo.Points)
									{
										if (chooseRect.IsPointInside(pos, true, true))
										{
											hittedObjects.Add(foilObject);
											break;
										}

									}
								}
							}
						}
					}
				}
		}

		/// <summary>
		/// Toggles transparent display of hit construction elements; each is removed from and
		/// reinserted into the view managers so its visualisation is rebuilt.
		/// </summary>
		private void ShowHittedObjects(bool highlight)
		{
			bool f = document.DisableAllViewMans(ViewManEnableToggleFlags.applicationLockedByUpdate);
			try
			{
				IIBaseObjectEnumerator baseObjectEnum = hittedObjects.GetEnumerator();
				while (baseObjectEnum.MoveNext())
				{
					var baseObj = (BaseObject)baseObjectEnum.Current;
					var boe = baseObj as BConstructionalElement;
					if (boe != null)
					{
						document.ViewManRemove(baseObj, false);
						boe.TransparentVisualization = highlight;
						document.ViewManInsert(baseObj, false);
					}
				}

			}
			finally
			{
				if (f) document.EnableAllViewMans(true);
			}
		}

		private void CreateCursorChoosePoly()
		{
			// The default cursor stays until the base point exists and something was hit; after
			// that a drag cursor is anchored at point 0 (pointFree) or point 3.
			if ((extendType == ePsiDetailExtendType.pointFree) && ((Points.Count <= 0) || (hittedObjects == null || hittedObjects.Count <= 0)))
			{
				// Defaultcursor
				CreateDefaultCursor(false);
			}
			else if ((extendType != ePsiDetailExtendType.pointFree) && ((Points.Count <= 3) || (hittedObjects == null || hittedObjects.Count <= 0)))
			{
				CreateDefaultCursor(false);
			}
			else
			{
				int pIndex = 0;
				if (extendType == ePsiDetailExtendType.pointFree) pIndex = 0; else pIndex = 3;
				UpdateAllViews(ViewUpdateReason.boundaryChanging);
				var c = new ExtendPsiDetailCursor(this, Points[pIndex], linearHitTolerance);
				cursor = c;
				UpdateAllViews(ViewUpdateReason.modifyCursor);
			}
		}

		/// <summary>
		/// Translation is the current point minus the base point plus ToggleOffset, with z forced
		/// to 0. For example, base (1,1,0), current (3,2,5) and a zero offset give (2,1,0).
		/// </summary>
		public void UpdateTranslation(Vector3 curPoint)
		{
			if (extendType == ePsiDetailExtendType.pointFree)
			{
				if ((chooseRect == null) || (Points.Count <= 0) || (Points[0] == null)) return;
				translation.CopyValuesFrom(curPoint - Points[0] + ToggleOffset); translation.z = 0;
			}
			else
			{
				if ((chooseRect == null) || (Points.Count <= 3) || (Points[3] == null)) return;
				translation.CopyValuesFrom(curPoint - Points[3] + ToggleOffset); translation.z = 0;
			}
		}

	}
}
