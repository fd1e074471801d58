/*
 * Builds dimension objects from points the user picks and inserts them into the document. The
 * constructor fixes the measure type and loads its properties. Each pick then passes through
 * TransferPoint, which branches by type: two-point types use a third pick as the line position;
 * N-point types gather collinear points in measurePoints until Enter; height types insert after
 * one or more picks. Cumulative types first show a preview with guide ticks and a line constraint
 * (ShowPreview), then use one more pick for the text position before InsertMeasure. Points, Count,
 * measurePoints, step and lineMoving are reset after each insertion, so several dimensions can be
 * placed in a row.
 */
using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Measurement
{
	// ########################################################## MeasureTool ###
	/// <summary>
	/// Tool for placing dimensions
	/// </summary>
	public class MeasureTool : ToolNPoints {
		/// <summary>
		/// Stage of the N-point workflow: 0 while collecting points, set to nSteps by the
		/// cumulative N-point branch once its preview is shown, so that the next pick chooses the
		/// text position.
		/// </summary>
		int step;
		/// <summary>
		/// 1 for Single and 2 for every other type, as set in the constructor.
		/// </summary>
		int nSteps;
		/// <summary>
		/// Reference point for shifting the collected N-point points onto the dimension line; set
		/// to the first collected point and writable through P1.
		/// </summary>
		Vector3 p1;
		Vector3 p2;
		MeasureType type;
		/// <summary>
		/// Points measured by the N-point types; from the third one on, each is projected onto the
		/// line through the first two.
		/// </summary>
		Vector3List measurePoints;
		/// <summary>
		/// Unit 2D direction from the first to the second measured point, set when the second point
		/// arrives.
		/// </summary>
		Vector2 direction;
		MeasureProperties props;
		/// <summary>
		/// Set by the first Enter in N-point types; while true, the next pick places the dimension
		/// line instead of adding a point.
		/// </summary>
		bool lineMoving;
		/// <summary>
		/// Temporary dimension shown by ShowPreview in the start view; it is inserted without an
		/// undo entry and is discarded by RemovePreview.
		/// </summary>
		BMeasure previewMeasure;
		/// <summary>
		/// Kept so that PopConstraintLine removes only the constraint this tool pushed.
		/// </summary>
		ToolConstraintLine constraintLine;
		/// <summary>
		/// Deduplicated endpoints of the preview's measure lines, shifted onto the line position;
		/// these are the candidates for the text position.
		/// </summary>
		Vector3List guidePoints;
		Vector3 textPosition;
		/// <summary>
		/// -1 means no text position has been chosen.
		/// </summary>
		int textPositionIndex = -1;

		// ========================================= Constructor =======================

		public MeasureTool(Document doc, BFoil foil, string undoText, Cursor cursor, int nPoints, MeasureType measureType)
			: base(doc, foil, undoText, cursor, Tool.ExclusiveMode.Exclusive, nPoints) {
			// Picks are not limited to the working plane, so measured points keep their own
			// height.
			restrictToWorkingPlane = false;
			// Reuses the stored base properties for BMeasure keyed by this measure type, so edits
			// to them persist between uses; new defaults are created only if none are found.
			props = (MeasureProperties) Application.BaseProps.FindBaseProperties(typeof(BMeasure), (int) measureType);
			if(props == null) props = new MeasureProperties(measureType);
			step = 0;
			nSteps = 1;
			type = measureType;
			// N-point types have no fixed point count, so they end through Enter (DoneByEnter)
			// rather than by reaching nPoints.
			if(type != MeasureType.Single) nSteps = 2;
			if(type == MeasureType.MultiNPoints || type == MeasureType.CumulativeNPoints) {
				flags |= Tool.ToolFlags.DoneByEnter;
			}
			measurePoints = new Vector3List();
			CreateCursor();
			Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71440));
			// Makes both measure lines and their texts visible in the active view; otherwise the
			// inserted dimension could be hidden.
			Tool.EnsureVisibiliy(Application.ActiveView, typeof(BMeasure));
			Tool.EnsureVisibiliy(Application.ActiveView, typeof(BMeasureText));
		}

		// ========================================= Properties ========================

		public override BasePropertiesCollList Properties {
			get {
				// Hands out the tool's own props instance, so edits in the property editor apply
				// to the next dimension inserted.
				BasePropertiesCollList list = new BasePropertiesCollList();
				list.Add(props);
				return list;
			}
		}

		public Vector3 P1 { get { return p1; } set { p1 = value; } }
		public Vector3 P2 { get { return p2; } set { p2 = value; } }
		public MeasureType Type { get { return type; } set { type = value; } }
		public Vector3List MeasurePoints { get { return measurePoints; } }
		public Vector2 Direction { get { return direction; } }
		public MeasureProperties Props { get { return props; } }
		public int NSteps { get { return nSteps; } }
		public int Steps { get { return step; } }
		public bool LineMoving { get { return lineMoving; } }

		// ========================================= Tool overrides ====================

		public virtual void CreateCursor() {
			cursor = new CursorMeasure(this);
		}

		public override Tool.Result OnMouseDown(object sender, System.Windows.Forms.MouseEventArgs e, IViewMapGeo viewMap) {
			// On the first pick the active view map becomes startViewMap; all previews and inserts
			// use it, even if later picks come from another view.
			if(Count == 0) {
				startViewMap = Application.ActiveViewMap;
				return base.OnMouseDown(sender, e, startViewMap as IViewMapGeo);
			}
			return base.OnMouseDown(sender, e, viewMap);
		}

		public override Tool.Result Finish(bool aborted) {
			// For N-point types the first non-aborted finish only switches to line-moving mode;
			// the second one returns Done.
			if(aborted) return Tool.Result.Abort;
			if(type == MeasureType.MultiNPoints || type == MeasureType.CumulativeNPoints) {
				if(!lineMoving) {
					lineMoving = true;
					return Tool.Result.GoOn;
				}
			}
			return Tool.Result.Done;
		}

		protected override Tool.Result TransferPoint(Vector3 point) {
			// The base call comes first: the code below reads Points and Count as already holding
			// this pick.
			base.TransferPoint(point);
			ViewMap2D viewMap = currentViewMap as ViewMap2D;
			// Only 2D views can place dimensions; picks in any other view are ignored.
			if(viewMap == null) return Tool.Result.GoOn;

			if(Count == 1) {
				if(type == MeasureType.Height1 || type == MeasureType.Height2) {
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71522));
				} else if(type == MeasureType.MultiNPoints || type == MeasureType.CumulativeNPoints) {
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71604));
				} else {
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71481));
				}
			} else if(Count == 2) {
				if(type == MeasureType.MultiAuto || type == MeasureType.CumulativeAuto) {
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71522));
				}
			} else if(Count == 3) {
				if(type == MeasureType.MultiAuto || type == MeasureType.CumulativeAuto) {
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71563));
				}
			}

			switch(type) {
				case MeasureType.Single:
				case MeasureType.MultiAuto: {
					// A second pick equal to the first is dropped and Count rolled back, so the
					// user must pick again and no zero-length dimension is built.
					if(Count == 2 && Points[0].NearEqual(Points[1])) {
						Points.RemoveAt(1);
						Count--;
						return Tool.Result.GoOn;
					}
					// The third pick is the line position; the text angle comes from the
					// first-to-second direction in view coordinates, so the text follows the
					// segment as it is seen on screen.
					if(Count == 3) {
						Vector2 start = viewMap.WorldCtoViewManC(Points[0]);
						Vector2 dir = viewMap.WorldCtoViewManC(Points[1]).SubtractNormalized(start);
						props.TextProps.Angle = dir.Angle;
						InsertMeasure();
						Points.Clear();
						Count = 0;
					}
					break;
				}
				case MeasureType.CumulativeAuto: {
					if(Count == 2 && Points[0].NearEqual(Points[1])) {
						Points.RemoveAt(1);
						Count--;
						return Tool.Result.GoOn;
					}
					if(Count == 3) {
						// The third pick only shows the preview; the fourth chooses the text
						// position among the preview's guide points and then inserts.
						ShowPreview();
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71563));
					} else if(Count == 4) {
						RemovePreview();
						SelectTextPosition(Points[0] - measurePoints[0]);
						Vector2 start = viewMap.WorldCtoViewManC(Points[0]);
						Vector2 dir = viewMap.WorldCtoViewManC(Points[1]).SubtractNormalized(start);
						props.TextProps.Angle = dir.Angle;
						InsertMeasure();
						Points.Clear();
						Count = 0;
					}
					break;
				}
				case MeasureType.MultiNPoints: {
					// Reached through lineMoving (after the first Enter). Without lineMoving,
					// Points gets the unshifted measured points and each measured point moves by
					// the distance from the first one to p1. Example: with p1 three units along +x
					// from the first point, every point moves three units along x, and
					// InsertMeasure then reads 3 as the offset.
					if(step == nSteps - 1 || lineMoving) {
						Vector2 start = viewMap.WorldCtoViewManC(measurePoints[0]);
						Vector2 dir = viewMap.WorldCtoViewManC(measurePoints[measurePoints.Count - 1]).SubtractNormalized(start);
						props.TextProps.Angle = dir.Angle;
						if(!lineMoving) {
							Points.Clear();
							for(int i = 0; i < measurePoints.Count; i++) Points.Add(measurePoints[i]);
							Vector2 shiftDir = new Vector2(p1).SubtractNormalized(new Vector2(measurePoints[0]));
							double shift = p1.GetDistanceTo(measurePoints[0]);
							for(int i = 0; i < measurePoints.Count; i++) {
								Vector2 moved = new Vector2(measurePoints[i]).AddedToPoint(shift, shiftDir);
								measurePoints[i] = new Vector3(moved);
							}
						} else {
							// In line-moving mode the latest pick is only the line position, so it
							// is dropped and Points keeps the measured points.
							Points.RemoveAt(Points.Count - 1);
						}
						// This pops the line constraint pushed by ShowPreview. As in RemovePreview,
						// it is popped only if it is still on top.
						PopConstraintLine();
						InsertMeasure();
						Points.Clear();
						measurePoints.Clear();
						step = 0;
						Count = 0;
						lineMoving = false;
					} else {
						// Checks run from most to fewest collected points; since each block adds
						// one point, a single pick cannot pass through two blocks. Example with
						// first (0,0) and second (2,0): pick (5,1) projects to (5,0) and is
						// accepted because (2,0) lies between (0,0) and (5,0); pick (1,1) projects
						// to (1,0) and is rejected.
						if(measurePoints.Count >= 2) {
							Vector3 projected = new Line3(measurePoints[0], measurePoints[1]).Project(currentPoint);
							if(measurePoints[measurePoints.Count - 1].NearEqual(projected)) {
								Points.RemoveAt(measurePoints.Count);
								Count--;
								return Tool.Result.GoOn;
							}
							if(!new Line3(measurePoints[0], projected).OnLineSegment(measurePoints[measurePoints.Count - 1])) {
								Points.RemoveAt(measurePoints.Count);
								Count--;
								return Tool.Result.GoOn;
							}
							// The projected point replaces the raw pick in Points, so both lists
							// hold the same points on the line.
							Points[measurePoints.Count] = projected;
							measurePoints.Add(projected);
						}
						if(measurePoints.Count == 1) {
							if(measurePoints[0].NearEqual(currentPoint)) {
								Points.RemoveAt(measurePoints.Count);
								Count--;
								return Tool.Result.GoOn;
							}
							Points[measurePoints.Count] = currentPoint;
							measurePoints.Add(currentPoint);
							direction = new Vector2(measurePoints[1]).SubtractNormalized(new Vector2(measurePoints[0]));
						}
						if(measurePoints.Count == 0) {
							Points[measurePoints.Count] = currentPoint;
							measurePoints.Add(currentPoint);
							p1 = currentPoint;
						}
						// Count stays at 1 however many points are collected; the real list is
						// measurePoints, and the status prompt stays on the N-point text.
						Count = 1;
					}
					break;
				}
				case MeasureType.CumulativeNPoints: {
					if(step == nSteps - 1 || lineMoving) {
						Vector2 start = viewMap.WorldCtoViewManC(measurePoints[0]);
						Vector2 dir = viewMap.WorldCtoViewManC(measurePoints[measurePoints.Count - 1]).SubtractNormalized(start);
						props.TextProps.Angle = dir.Angle;
						if(!lineMoving) {
							Points.Clear();
							for(int i = 0; i < measurePoints.Count; i++) Points.Add(measurePoints[i]);
							Vector2 shiftDir = new Vector2(p1).SubtractNormalized(new Vector2(measurePoints[0]));
							double shift = p1.GetDistanceTo(measurePoints[0]);
							for(int i = 0; i < measurePoints.Count; i++) {
								Vector2 moved = new Vector2(measurePoints[i]).AddedToPoint(shift, shiftDir);
								measurePoints[i] = new Vector3(moved);
							}
						} else {
							Points.RemoveAt(Points.Count - 1);
						}
						// Unlike MultiNPoints, nothing is inserted yet: the preview appears, and
						// step = nSteps sends the next pick to the text-position branch.
						ShowPreview();
						Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71563));
						step = nSteps;
						lineMoving = false;
					} else if(step == nSteps) {
						// This pick only chooses the text position, so it is removed from Points
						// before the dimension is built. The offset from the line position back to
						// the first pick is applied to the chosen guide point.
						Points.RemoveAt(Points.Count - 1);
						RemovePreview();
						SelectTextPosition(Points[0] - measurePoints[0]);
						InsertMeasure();
						Points.Clear();
						measurePoints.Clear();
						step = 0;
						Count = 0;
						lineMoving = false;
					} else {
						if(measurePoints.Count >= 2) {
							Vector3 projected = new Line3(measurePoints[0], measurePoints[1]).Project(currentPoint);
							if(measurePoints[measurePoints.Count - 1].NearEqual(projected)) {
								Points.RemoveAt(measurePoints.Count);
								Count--;
								return Tool.Result.GoOn;
							}
							if(!new Line3(measurePoints[0], projected).OnLineSegment(measurePoints[measurePoints.Count - 1])) {
								Points.RemoveAt(measurePoints.Count);
								Count--;
								return Tool.Result.GoOn;
							}
							Points[measurePoints.Count] = projected;
							measurePoints.Add(projected);
						}
						if(measurePoints.Count == 1) {
							if(measurePoints[0].NearEqual(currentPoint)) {
								Points.RemoveAt(measurePoints.Count);
								Count--;
								return Tool.Result.GoOn;
							}
							Points[measurePoints.Count] = currentPoint;
							measurePoints.Add(currentPoint);
							direction = new Vector2(measurePoints[1]).SubtractNormalized(new Vector2(measurePoints[0]));
						}
						if(measurePoints.Count == 0) {
							Points[measurePoints.Count] = currentPoint;
							measurePoints.Add(currentPoint);
							p1 = currentPoint;
						}
						Count = 1;
					}
					break;
				}
				case MeasureType.Height1:
				case MeasureType.Height2: {
					// In a top view one pick is enough; a section view needs two or more picks,
					// and the latest pick sets the direction.
					ViewMan2D viewMan = viewMap.ViewMan as ViewMan2D;
					if(viewMan == null) return Tool.Result.GoOn;
					if(viewMan is ViewManTopView) {
						if(Count == 1) {
							InsertHeightMeasure(false);
							Points.Clear();
							Count = 0;
						}
					}
					if(viewMan is ViewManSection) {
						if(Count >= 2) {
							Vector2 first = viewMap.WorldCtoViewManC(Points[0]);
							Vector2 second = viewMap.WorldCtoViewManC(Points[1]);
							Vector2 picked = viewMap.WorldCtoViewManC(point);
							bool up = true;
							// Example: first (0,0), second (4,2), latest pick at y = -1. Because
							// the second is right of the first and the pick is below the first, up
							// becomes false; mirrored, the condition is tested with x reversed.
							if(second.x > first.x && picked.y < first.y) up = false;
							if(first.x > second.x && picked.y > first.y) up = false;
							InsertHeightMeasure(up);
							Points.Clear();
							Count = 0;
						}
					}
					break;
				}
			}
			return Tool.Result.GoOn;
		}

		public override Tool.Result OnKeyDown(object sender, System.Windows.Forms.KeyEventArgs e, IViewMapGeo viewMap) {
			// The base handles the key first. Single returns its result unchanged; other types may
			// override it below.
			Tool.Result result = base.OnKeyDown(sender, e, viewMap);
			if(type == MeasureType.Single) return result;

			if(type == MeasureType.MultiNPoints || type == MeasureType.CumulativeNPoints) {
				// The first Enter starts line-moving mode. A second Enter inserts directly, taking
				// the text angle from world X/Y of the first and last measured points, not from
				// view coordinates.
				if(result == Tool.Result.Done) {
					if(!lineMoving) {
						lineMoving = true;
						return Tool.Result.GoOn;
					}
					lineMoving = false;
					Vector2 start = new Vector2(measurePoints[0]);
					Vector2 end = new Vector2(measurePoints[measurePoints.Count - 1]);
					Vector2 dir = end.SubtractNormalized(start);
					props.TextProps.Angle = dir.Angle;
					InsertMeasure();
					Points.Clear();
					measurePoints.Clear();
					step = 0;
					Count = 0;
					return Tool.Result.GoOn;
				}
			}

			if(e.KeyCode == System.Windows.Forms.Keys.Escape) {
				// Escape also drops the cumulative preview and its line constraint. With at most
				// one measured point the tool ends (Done); otherwise the collected points are
				// discarded and Abort is returned.
				if(type == MeasureType.CumulativeAuto || type == MeasureType.CumulativeNPoints) {
					RemovePreview();
				}
				if(measurePoints.Count <= 1) return Tool.Result.Done;
				Points.Clear();
				measurePoints.Clear();
				step = 0;
				Count = 0;
				return Tool.Result.Abort;
			}
			return result;
		}

		public override void SetStatusbarText() {
			// Mirrors the prompts set in TransferPoint for each Count; at counts above 3 the
			// current text is left as it is.
			if(Count == 0) {
				Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71440));
				return;
			}
			if(Count == 1) {
				if(type == MeasureType.Height1 || type == MeasureType.Height2) {
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71522));
					return;
				}
				if(type == MeasureType.MultiNPoints || type == MeasureType.CumulativeNPoints) {
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71604));
					return;
				}
				Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71481));
				return;
			}
			if(Count == 2) {
				if(type == MeasureType.MultiNPoints || type == MeasureType.CumulativeNPoints) {
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71604));
					return;
				}
				Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71522));
				return;
			}
			if(Count == 3) {
				if(type == MeasureType.MultiAuto || type == MeasureType.CumulativeAuto) {
					Application.StatusbarText = ResourceHelper.GetString(A.UA.L(71563));
				}
			}
		}

		// ========================================= Private methods ===================

		/// <summary>
		/// Picks the guide point at or nearest to the current point as text position
		/// </summary>
		void SelectTextPosition(Vector3 offset) {
			// An exact match with the current point wins at once; otherwise the nearest guide
			// point is used. With no guide points, textPosition stays null and the index stays -1.
			int index = 0;
			double minDistance = double.MaxValue;
			int nearest = -1;
			textPositionIndex = -1;
			textPosition = null;
			foreach(Vector3 guidePoint in guidePoints) {
				if(guidePoint == CurrentPoint) {
					// The offset moves the guide point from the line position back by the distance
					// the preview was shifted.
					textPosition = guidePoint.Translated(offset);
					textPositionIndex = index;
					break;
				}
				double distance = CurrentPoint.GetDistanceTo(guidePoint);
				if(distance < minDistance) {
					minDistance = distance;
					nearest = index;
				}
				index++;
			}
			if(textPosition == null && nearest >= 0) {
				textPosition = guidePoints[nearest].Translated(offset);
				textPositionIndex = nearest;
			}
		}

		/// <summary>
		/// Creates the dimension from the collected points and inserts it into the document
		/// </summary>
		void InsertMeasure() {
			// A start view that is not 2D or has no view manager aborts before any undo entry is
			// opened. Height types return after the status update, because InsertHeightMeasure
			// does their insertion.
			UpdateAllViews(ViewUpdateReason.ClearCursor);
			ViewMap2D viewMap = startViewMap as ViewMap2D;
			if(viewMap == null || viewMap.ViewMan == null) return;
			bool viewSpecific = viewMap.ViewMan.PrefersViewSpecific;
			SetStatusbarText();
			if(type == MeasureType.Height1 || type == MeasureType.Height2) return;

			double offset = 0d;
			bool onLeft = false;
			if(measurePoints.Count > 0) {
				// The offset is the distance from the first measured point to the first pick.
				// onLeft records on which side of the picked segment the line lies in view
				// coordinates, which tells the dimension which way to offset.
				offset = measurePoints[0].GetDistanceTo(Points[0]);
				Vector2 linePoint = viewMap.WorldCtoViewManC(measurePoints[0]);
				Vector2 start = viewMap.WorldCtoViewManC(Points[0]);
				Vector2 end = viewMap.WorldCtoViewManC(Points[1]);
				onLeft = linePoint.OnLeftSide(start, end);
			}
			// The constructors run inside the open undo entry. If one throws, the error is logged
			// and the entry closed, so no undo entry is left open.
			document.DocUndoManager.OpenEntry(UndoManager.UndoType.Inserted, undoText);
			BMeasure measure = null;
			try {
				if(type == MeasureType.MultiNPoints) {
					measure = new BMeasure(document, startViewMap.View, viewSpecific, Points, offset, onLeft, type, props);
				} else if(type == MeasureType.CumulativeNPoints) {
					MeasureCumulativeProperties cumulativeProps = props as MeasureCumulativeProperties;
					// Cumulative dimensions need cumulative properties; if the stored ones are of
					// another kind, fresh defaults for the type are used.
					if(cumulativeProps == null) cumulativeProps = new MeasureCumulativeProperties(MeasureType.CumulativeNPoints);
					measure = new BMeasureCumulative(document, startViewMap.View, viewSpecific, Points, offset, onLeft, cumulativeProps, textPosition);
				} else if(type == MeasureType.CumulativeAuto) {
					MeasureCumulativeProperties cumulativeProps = props as MeasureCumulativeProperties;
					if(cumulativeProps == null) cumulativeProps = new MeasureCumulativeProperties(MeasureType.CumulativeAuto);
					measure = new BMeasureCumulative(document, startViewMap.View, viewSpecific, Points[0], Points[1], offset, onLeft, cumulativeProps, textPosition);
				} else {
					measure = new BMeasure(document, startViewMap.View, viewSpecific, Points[0], Points[1], offset, onLeft, type, props);
				}
			} catch(Exception ex) {
				Logging.Log(this, A.UA.L(78152), ex, LoggingType.Error);
				document.DocUndoManager.CloseEntry();
				return;
			}
			// View-specific dimensions belong only to the start view; all others go onto the
			// tool's foil.
			if(measure.IsViewSpecific) {
				document.InsertExclusively(measure, startViewMap, Document.UndoMode.CreateItem);
			} else {
				document.Insert(measure, foil, Document.UndoMode.CreateItem);
			}
			document.DocUndoManager.CloseEntry();
		}

		/// <summary>
		/// Creates a height dimension and inserts it into the document
		/// </summary>
		void InsertHeightMeasure(bool up) {
			UpdateAllViews(ViewUpdateReason.ClearCursor);
			bool isSection = (startViewMap as ViewMap2D).ViewMan is ViewManSection;
			SetStatusbarText();
			// A top-view height has one pick; it is doubled so Points[1] exists for the level
			// lookup and the constructor.
			if(Points.Count == 1) Points.Add(Points[0]);
			props.TextProps.TextData.HAlign = HAlignment.Center;
			props.TextProps.TextData.VAlign = VAlignment.Center;
			// In a section the height is the z of the first pick. In a top view it is the foil's
			// drop level under the second point, or for Height2 the working plane's z.
			double height = isSection ? Points[0].z : foil.GetDropLevel(Points[1].x, Points[1].y);
			if(type == MeasureType.Height2) {
				height = isSection ? Points[0].z : foil.WorkingPlane.PlanePoint.z;
			}
			props.TextProps.Text = props.GetFormatedText(height);
			// The section flag is passed where the other constructors take the view-specific flag,
			// so section heights belong to their view only.
			BMeasure measure = new BMeasure(document, startViewMap.View, isSection, Points[0], Points[1], 0d, up, type, props);
			if(measure.IsViewSpecific) {
				document.InsertExclusively(measure, startViewMap, undoText);
				return;
			}
			document.Insert(measure, foil, undoText);
		}

		/// <summary>
		/// Shows a temporary dimension with guide ticks and constrains the cursor to its line
		/// </summary>
		void ShowPreview() {
			// Any earlier preview is removed first, and its constraint popped with it, so only one
			// preview and one tool constraint exist at a time.
			UpdateAllViews(ViewUpdateReason.ClearCursor);
			if(previewMeasure != null) {
				RemovePreview();
				previewMeasure = null;
			}
			ViewMap2D viewMap = startViewMap as ViewMap2D;
			if(viewMap == null) return;
			ViewMan2D viewMan = viewMap.ViewMan2D;
			if(viewMan == null) return;
			ViewManSection section = viewMan as ViewManSection;

			double offset = 0d;
			bool onLeft = false;
			if(measurePoints.Count > 0) {
				offset = measurePoints[0].GetDistanceTo(Points[0]);
				Vector2 linePoint = viewMap.WorldCtoViewManC(measurePoints[0]);
				Vector2 first = viewMap.WorldCtoViewManC(Points[0]);
				Vector2 second = viewMap.WorldCtoViewManC(Points[1]);
				onLeft = linePoint.OnLeftSide(first, second);
			}
			// CumulativeAuto spans its first two picks; N-point types span from the first to the
			// last point.
			int lastIndex = type == MeasureType.CumulativeAuto ? 1 : Points.Count - 1;
			// The shift moves the picked line onto the measured-point position, so the constraint
			// line and the guide points sit where the user moves the dimension.
			Vector3 shift = measurePoints[0] - Points[0];
			Vector3 start = new Vector3(Points[0]);
			Vector3 end = new Vector3(Points[lastIndex]);
			if(start == null || end == null) return;
			start.Translate(shift);
			end.Translate(shift);
			// Pushing the line constraint keeps later picks on this line until PopConstraintLine
			// removes it.
			constraintLine = new ToolConstraintLine(new Line3(start, end), false);
			ToolConstraintStack.Push(constraintLine);

			try {
				if(type == MeasureType.MultiNPoints || type == MeasureType.CumulativeNPoints) {
					previewMeasure = new BMeasure(document, startViewMap.View, true, Points, offset, onLeft, type, props);
				} else {
					previewMeasure = new BMeasure(document, startViewMap.View, true, Points[0], Points[1], offset, onLeft, type, props);
				}
				previewMeasure.objectFoil = viewMap.ActiveFoil;
			} catch(Exception ex) {
				Logging.Log(this, A.UA.L(78197), ex, LoggingType.Error);
				// If the preview cannot be built, its constraint is popped again, so picks are not
				// left constrained with nothing shown.
				previewMeasure = null;
				PopConstraintLine();
				return;
			}

			// The view manager stays disabled while the segments are inserted; the finally block
			// re-enables it even if an insert throws.
			viewMan.Disable(true);
			try {
				V2DObjectBehaviorFlags behavior = V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Snapable;
				if(section != null) {
					// Section views insert the segments without clipping.
					section.InsertLineSegmentNoClip(previewMeasure, start, end, LineProperties.Default, behavior);
				} else {
					viewMan.InsertLineSegment(previewMeasure, start, end, LineProperties.Default, behavior);
				}
				MeasureLineList lines = previewMeasure.Lines;
				Vector3 axis = end - start;
				axis.Normalize();
				LineProperties tickProps = new LineProperties(LineProperties.Default);
				tickProps.LineColor = System.Drawing.Color.Red;
				guidePoints = new Vector3List();
				// For every measure line, both endpoints become guide points and get a red tick of
				// the properties' GuideLength across the axis, marking where the text can go.
				foreach(BMeasureLine line in lines) {
					if(line == null) continue;
					Vector3 lineStart = line.P1.Translated(shift);
					Vector3 lineEnd = line.P2.Translated(shift);
					AddGuidePoint(lineStart);
					AddGuidePoint(lineEnd);
					if(lineStart != null) {
						Line3 tick = CreateTickLine(viewMan, lineStart, axis, previewMeasure.Props.GuideLength);
						if(section != null) {
							section.InsertLineSegmentNoClip(previewMeasure, tick.p1, tick.p2, tickProps, behavior);
						} else {
							viewMan.InsertLineSegment(previewMeasure, tick.p1, tick.p2, tickProps, behavior);
						}
					}
					if(lineEnd != null) {
						Line3 tick = CreateTickLine(viewMan, lineEnd, axis, previewMeasure.Props.GuideLength);
						if(section != null) {
							section.InsertLineSegmentNoClip(previewMeasure, tick.p1, tick.p2, tickProps, behavior);
						} else {
							viewMan.InsertLineSegment(previewMeasure, tick.p1, tick.p2, tickProps, behavior);
						}
					}
				}
			} finally {
				viewMan.Enable(true);
			}
		}

		/// <summary>
		/// Removes the temporary dimension and its line constraint
		/// </summary>
		void RemovePreview() {
			// Without a preview nothing is removed, so the constraint is popped only together with
			// an existing preview.
			if(previewMeasure == null) return;
			ViewMap2D viewMap = startViewMap as ViewMap2D;
			if(viewMap == null) return;
			ViewMan2D viewMan = viewMap.ViewMan2D;
			if(viewMan == null) return;

			viewMan.RemoveBaseObject(previewMeasure, false);
			previewMeasure = null;

			PopConstraintLine();
		}

		/// <summary>
		/// Pops the line constraint pushed by ShowPreview and forgets it, but only if it is still
		/// on top of the constraint stack
		/// </summary>
		void PopConstraintLine() {
			// The reference check leaves the stack untouched if some other constraint has been
			// pushed on top since.
			if(constraintLine != null && object.ReferenceEquals(constraintLine, ToolConstraintStack.Peek())) {
				ToolConstraintStack.Pop();
				constraintLine = null;
			}
		}

		/// <summary>
		/// Creates a tick line of the given length across the axis at the given point
		/// </summary>
		Line3 CreateTickLine(ViewMan2D viewMan, Vector3 point, Vector3 axis, double length) {
			// Works in view coordinates, so the tick is GuideLength long on screen: half on each
			// side of the point, perpendicular to the axis. Example: length 10 gives 5 on each
			// side.
			Vector2 center = new Vector2(viewMan.WCtoViewManC(point));
			Vector2 dir = new Vector2(viewMan.WCtoViewManC(axis));
			dir.Normalize();
			Vector3 start = viewMan.ViewManCtoWC(new Vector3(center.AddedToPoint(length / 2d, dir.PerpendicularedRight())));
			Vector3 end = viewMan.ViewManCtoWC(new Vector3(center.AddedToPoint(length / 2d, dir.Perpendiculared())));
			return new Line3(start, end);
		}

		/// <summary>
		/// Adds a point to the guide points unless it is already there
		/// </summary>
		void AddGuidePoint(Vector3 point) {
			// Equal points are skipped, so an endpoint shared by two adjacent measure lines is
			// added only once. Calls made while guidePoints is null do nothing.
			if(point == null) return;
			if(guidePoints == null) return;
			foreach(Vector3 guidePoint in guidePoints) {
				if(point == guidePoint) return;
			}
			guidePoints.Add(point);
		}
	}
}
