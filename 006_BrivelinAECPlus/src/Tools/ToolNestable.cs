/*
 * A base tool that can be stacked on another tool to pick elements or planes for it, reporting its
 * lifecycle through events. An optional type list filters picks: SnapBeamComponents searches 3D
 * snap hits, or the objects under the cursor in a 2D view, for a matching AECNcNodeElement.
 * SnapPlanePN derives a plane from a snapped line, plane or 3D guide. Finish (unless aborted),
 * OnActivate, OnDeactivate and OnDataReceived each run the base handler first, then raise their
 * event with a null payload. LeaveObject hands the tool itself back as the result.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.Tools
{
	public class ToolNestable : Tool
	{
		public delegate void OnFinishEventHandler(object sender, ToolEventSenderArgs args);
		public delegate void OnActivateEventHandler(object sender, ToolEventSenderArgs args);
		public delegate void OnDeactivateEventHandler(object sender, ToolEventSenderArgs args);
		public delegate void OnDataReceivedEventHandler(object sender, ToolEventSenderArgs args);
		public delegate void OnSelectedObjectEventHandler(object sender, ToolEventSenderArgs args);

		
		/// <summary>
		/// The type list is copied, so later changes to the caller's list have no effect here. A
		/// null list means every AECNcNodeElement may be picked.
		/// </summary>
		// Nestable: pushed on the tool that takes its picks (LeaveObject); 007's stack aborts every tool below an Exclusive one
		public ToolNestable(Brivelin.CyCore.Document doc, BFoil foil, string undoText, Brivelin.CyCore.Cursors.Cursor cursor, TypeList SelObjTypeList)
			: base(doc, foil, undoText, cursor, Tool.ExclusiveMode.Nestable)
		{
			// Any non-null list, even an empty one, becomes a filter; m_cSelObjTypes stays null
			// only when no list is given.
			if (SelObjTypeList != null)
			{
				m_cSelObjTypes = new TypeList();
				ITypeEnumerator enumerator = SelObjTypeList.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						Type objectType = enumerator.Current;
						int num = m_cSelObjTypes.Add(objectType);
					}
				}
				finally
				{
					IDisposable disposable = enumerator as IDisposable;
					if (disposable != null)
					{
						disposable.Dispose();
					}
				}
			}

			// The type-list constructor turns on FilterActive and lifts the working-plane
			// restriction; the other constructor keeps the base settings.
			flags = Tool.ToolFlags.FilterActive;
			restrictToWorkingPlane = false;
		}

		/// <summary>
		/// The filter stays null here, so any AECNcNodeElement may be picked, and the caller
		/// chooses the exclusive mode.
		/// </summary>
		public ToolNestable(Brivelin.CyCore.Document doc, BFoil foil, string undoText, Brivelin.CyCore.Cursors.Cursor cursor, Tool.ExclusiveMode exclusiveMode)
			: base(doc, foil, undoText, cursor, exclusiveMode)
		{
		}

        public event OnFinishEventHandler onFinish;
        public event OnActivateEventHandler onActivate;
        public event OnDeactivateEventHandler onDeactivate;
        public event OnDataReceivedEventHandler onDataReceived;
        public event OnSelectedObjectEventHandler OnSelectedObject;

        /// <summary>
        /// Public, so other code can raise the selection event. Unlike the private raisers, it
        /// passes the caller's args through and logs nothing when there is no handler.
        /// </summary>
        public void FireOnSelectedObject(object sender, ToolEventSenderArgs args)
        {
            if (OnSelectedObject != null)
            {
				OnSelectedObject(sender, args);
            }
        }

		private void FireOnFinish(object sender, ToolEventSenderArgs args)
		{
			// A missing handler is only logged at debug level; all four private raisers log the
			// same resource string.
			if (this.onFinish == null)
			{
				Logging.Log(this, ResourceHelper.GetString("Log_NoDelegateForFinishEvent"), LoggingType.Debug);
			}
			else
			{
				this.onFinish(sender, args);
			}
		}

		private void FireOnActivate(object sender, ToolEventSenderArgs args)
		{
			if (onActivate == null)
			{
				Logging.Log(this, ResourceHelper.GetString("Log_NoDelegateForFinishEvent"), LoggingType.Debug);
			}
			else
			{
				this.onActivate(sender, args);
			}
		}

		private void FireOnDeactivate(object sender, ToolEventSenderArgs args)
		{
			if (onDeactivate == null)
			{
				Logging.Log(this, ResourceHelper.GetString("Log_NoDelegateForFinishEvent"), LoggingType.Debug);
			}
			else
			{
				this.onDeactivate(sender, args);
			}
		}

		private void FireOnDataReceived(object sender, ToolEventSenderArgs args)
		{
			if (onDataReceived == null)
			{
				Logging.Log(this, ResourceHelper.GetString("Log_NoDelegateForFinishEvent"), LoggingType.Debug);
			}
			else
			{
				this.onDataReceived(sender, args);
			}
		}

		#region public methods
		/// <summary>
		/// Returns the first picked AECNcNodeElement that passes the type filter. When there are
		/// snap hits in a 3D view, only those hits are searched, and null is returned if none
		/// match. Otherwise the active 2D view is asked what lies under point. Any exception is
		/// logged with its stack trace and yields null.
		/// </summary>
		public AECNcNodeElement SnapBeamComponents(Vector3 point)
		{
			try
			{
				SnapInfo snapInfo = base.snapInfo;
				if (snapInfo != null)
				{
					if (snapInfo.Count > 0)
					{
						if (base.CurrentViewMap is ViewMap3D)
						{
							ISnapDataEnumerator enumerator = snapInfo.GetEnumerator();
							try
							{
								while (enumerator.MoveNext())
								{
									SnapData snapData = enumerator.Current;
									if (snapData.SnapObject3D != null)
									{
										// The lookup uses the GUID of the hit's Root, not of the
										// hit itself.
										AECNcNodeElement aECNcNodeElement = base.Document.FindBaseObjectByGuid(snapData.SnapObject3D.Root.GUID) as AECNcNodeElement;
										if (aECNcNodeElement != null)
										{
											if (m_cSelObjTypes == null)
											{
												return aECNcNodeElement;
											}
											if (m_cSelObjTypes.IndexOf(aECNcNodeElement.GetType()) >= 0)
											{
												return aECNcNodeElement;
											}
										}
									}
								}
							}
							finally
							{
								IDisposable disposable = enumerator as IDisposable;
								if (disposable != null)
								{
									disposable.Dispose();
								}
							}
							return null;
						}
					}
				}
				// Reached when there are no snap hits or the current view is not 3D; point is used
				// only on this path.
				ViewMap2D viewMap2D = Brivelin.CyCore.Application.ActiveViewMap as ViewMap2D;
				if (viewMap2D == null)
				{
					return null;
				}
				ObjectDetectionArgs objectDetectionArgs = new ObjectDetectionArgs();
				if (m_cSelObjTypes == null)
				{
					// Without a filter, the 2D search includes AECNcNodeElement, matching the 3D
					// branch, which accepts any AECNcNodeElement.
					int num = objectDetectionArgs.IncludeTypes.Add(typeof(AECNcNodeElement));
				}
				else
				{
					ITypeEnumerator enumerator2 = m_cSelObjTypes.GetEnumerator();
					try
					{
						while (enumerator2.MoveNext())
						{
							Type objectType = enumerator2.Current;
							int num2 = objectDetectionArgs.IncludeTypes.Add(objectType);
						}
					}
					finally
					{
						IDisposable disposable2 = enumerator2 as IDisposable;
						if (disposable2 != null)
						{
							disposable2.Dispose();
						}
					}
				}
				BaseObjectCollList baseObjectCollList = viewMap2D.ObjectsUnderCursor(point, objectDetectionArgs);
				if (baseObjectCollList != null)
				{
					// Only the first detected object is considered; if it is not an
					// AECNcNodeElement, the result is null.
					return baseObjectCollList[0] as AECNcNodeElement;
				}
				return null;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
			return null;
		}

		/// <summary>
		/// Builds a plane from the first usable snap hit and reports its source in parentObj. In a
		/// 2D view, the first snapped line gives a plane through that line that contains both the
		/// line direction and the view ray. Otherwise, the first hit with a snap plane gives that
		/// plane through the snap point, and a hit on a 3D guide gives a plane through the guide's
		/// P1.
		/// </summary>
		public virtual PlanePN SnapPlanePN(out object parentObj)
		{
			parentObj = null;
			
			try
			{
				SnapInfo snapInfo = base.snapInfo;
				if (snapInfo == null)
				{
					return null;
				}
				if (snapInfo.ViewMap is ViewMap2D)
				{
					ISnapDataEnumerator enumerator = snapInfo.GetEnumerator();
					try
					{
						while (enumerator.MoveNext())
						{
							SnapData snapData = enumerator.Current;
							if (snapData.SnapLine != null)
							{
								Point dotNetPoint = base.CurrentViewMap.WCtoDC(base.currentPoint);
								Ray viewRay = (base.CurrentViewMap as ViewMapGeo).GetViewRay(dotNetPoint);
								ViewMan2D viewMan2D = snapInfo.ViewMap.ViewMan as ViewMan2D;
								if (viewMan2D == null)
								{
									return null;
								}
								Brivelin.CyMath.Geo3D.Line3 line = new Brivelin.CyMath.Geo3D.Line3(new Vector3(snapData.SnapLine.p1), new Vector3(snapData.SnapLine.p2));
								// The snap line is given in the 2D view's coordinates and is
								// converted to world coordinates before use; parentObj receives
								// this world-space line.
								Brivelin.CyMath.Geo3D.Line3 line2 = viewMan2D.ViewManCtoWC(line);
								Vector3 lhs = Vector3.Normalize(line2.p2 - line2.p1);
								Vector3 vector2 = Vector3.CrossProduct(lhs, viewRay.direction);
								parentObj = line2;
								return new PlanePN(line2.p1, vector2, snapData);
							}
						}
					}
					finally
					{
						IDisposable disposable = enumerator as IDisposable;
						if (disposable != null)
						{
							disposable.Dispose();
						}
					}
					return null;
				}
				ISnapDataEnumerator enumerator2 = snapInfo.GetEnumerator();
				try
				{
					while (enumerator2.MoveNext())
					{
						SnapData snapData2 = enumerator2.Current;
						if (snapData2.SnapPlane != null)
						{
							Vector3 normal = snapData2.SnapPlane.Normal.Clone() as Vector3;
							Vector3 vector3 = snapData2.SnapPointWC.Clone() as Vector3;
							if (snapData2.SnapObject3D != null)
							{
								parentObj = base.Document.FindBaseObjectByGuid(snapData2.SnapObject3D.Root.GUID) as BaseObject;
							}
							return new PlanePN(vector3, normal, snapData2);
						}
						// Only hits without a snap plane get here, and the guide lookup uses the
						// hit's own GUID rather than its Root's.
						if (snapData2.SnapObject3D != null)
						{
							BGuide3D bGuide3D = base.Document.FindBaseObjectByGuid(snapData2.SnapObject3D.GUID) as BGuide3D;
							if (bGuide3D != null)
							{
								Vector3 vector4 = Vector3.Normalize(bGuide3D.P2 - bGuide3D.P1);
								Vector3 vector5 = null;
								if (bGuide3D.ReferencePlane != null)
								{
									vector5 = Vector3.CrossProduct(vector4, bGuide3D.ReferencePlane.Normal);
								}
								else
								{
									// With no reference plane, the normal is the guide direction
									// turned 90 degrees in XY, which gives a vertical plane along
									// the guide. A guide along (1,0,0) gets normal (0,1,0). A
									// guide along Z gets a zero vector, so the method returns null
									// without checking later hits.
									vector5 = new Vector3(0f - vector4.y, vector4.x, 0.0);
									if (vector5.Length > 1E-05)
									{
										double num = vector5.Normalize();
									}
									else
									{
										vector5 = null;
									}
								}
								if (vector5 == null)
								{
									return null;
								}
								parentObj = bGuide3D;
								return new PlanePN(bGuide3D.P1, vector5, snapData2);
							}
						}
					}
				}
				finally
				{
					IDisposable disposable2 = enumerator2 as IDisposable;
					if (disposable2 != null)
					{
						disposable2.Dispose();
					}
				}
				return null;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
			return null;
		}

		/// <summary>
		/// These are virtual no-ops: SubToolCanceled does nothing, and IsPlaneExsisting returns
		/// false unless overridden.
		/// </summary>
		public virtual void SubToolCanceled() { }
		public virtual bool IsPlaneExsisting(Vector3 point) { return false; }

		#endregion

		#region protected methods
		/// <summary>
		/// Builds a 4 by 0.5 rectangle in local x/z, centred at the foot of the perpendicular from
		/// point onto the line. It is placed in a frame whose axes are the line direction, that
		/// direction crossed with the plane normal, and the normal, preceded by RotationX(0, 1).
		/// The first triangle pair covers the rectangle; the second pair covers it again with the
		/// opposite winding.
		/// </summary>
		protected Triangle3List CreateTrianglesFromLine(Brivelin.CyMath.Geo3D.Line3 l3, PlanePN plane, Brivelin.CyMath.Vector3 point)
		{
			Triangle3List triangle3List = new Triangle3List();
			Brivelin.CyMath.Vector3 pPoint = l3.PerpendicularPoint(point);
			Brivelin.CyMath.Vector3 vector = Brivelin.CyMath.Vector3.Normalize(l3.p2 - l3.p1);
			Brivelin.CyMath.Vector3 v = Brivelin.CyMath.Vector3.CrossProduct(vector, plane.Normal);
			Matrix4 matrix = new Matrix4();
			matrix.SetCoordinateSystem(pPoint, vector, v, plane.Normal);
			matrix = Matrix4.RotationX(0f, 1f) * matrix;
			Triangle3 value = new Triangle3(new Vector3(-2f, 0f, -0.25f), new Vector3(2f, 0f, -0.25f), new Vector3(2f, 0f, 0.25f));
			Triangle3 value2 = new Triangle3(new Vector3(2f, 0f, 0.25f), new Vector3(-2f, 0f, 0.25f), new Vector3(-2f, 0f, -0.25f));
			Triangle3 value3 = new Triangle3(new Vector3(-2f, 0f, 0.25f), new Vector3(2f, 0f, 0.25f), new Vector3(2f, 0f, -0.25f));
			Triangle3 value4 = new Triangle3(new Vector3(-2f, 0f, 0.25f), new Vector3(2f, 0f, -0.25f), new Vector3(-2f, 0f, -0.25f));
			value.Transform(matrix);
			value2.Transform(matrix);
			value3.Transform(matrix);
			value4.Transform(matrix);
			int num = triangle3List.Add(value);
			triangle3List.Add(value2);
			int num2 = triangle3List.Add(value3);
			triangle3List.Add(value4);
			return triangle3List;
		}

		/// <summary>
		/// In a 3D view, intersects the view ray through currentPoint with the first snapped plane
		/// and moves distanceInViewdirection along the normalised view direction. For example, 0.5
		/// with an intersection at (0,0,0) and view direction (0,0,-2) gives (0,0,-1). Otherwise,
		/// or when the ray misses the plane, a new vector at currentPoint is returned.
		/// </summary>
		protected Vector3 GetInterPoint(double distanceInViewdirection)
		{
			SnapInfo snapInfo = base.snapInfo;
			if (snapInfo != null)
			{
				if (snapInfo.ViewMap is ViewMap3D)
				{
					for (int i = 0; i < snapInfo.Count; i++)
					{
						if (snapInfo[i].SnapPlane != null)
						{
							Vector3 normal = snapInfo[i].SnapPlane.Normal.Clone() as Vector3;
							PlanePN pn = new PlanePN(snapInfo[i].SnapPointWC.Clone() as Vector3, normal);
							Point dotNetPoint = base.CurrentViewMap.WCtoDC(base.currentPoint);
							Ray viewRay = (base.CurrentViewMap as ViewMapGeo).GetViewRay(dotNetPoint);
							Vector3 vector = pn.Intersection(viewRay.origin, viewRay.origin + viewRay.direction);
							if (vector != null)
							{
								return vector + Vector3.Normalize(viewRay.direction) * distanceInViewdirection;
							}
							return new Vector3(base.currentPoint);
						}
					}
				}
			}
			return new Vector3(base.currentPoint);
		}
		#endregion

		#region override methods
		public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
		{
			base.ModifyCursorOnReplace(viewMap);
			Trace.WriteLine("ModifyCursorOnReplace -> DonÕt think you should be using it!");
		}
		
		/// <summary>
		/// onFinish is raised only for a normal finish, after the base has produced the result; an
		/// aborted finish raises nothing.
		/// </summary>
		public override Tool.Result Finish(bool aborted)
		{
			Tool.Result result = base.Finish(aborted);
			if (!aborted)
			{
				ToolEventSenderArgs args = new ToolEventSenderArgs(null);
				FireOnFinish(this, args);
			}
			return result;
		}

		public override void OnActivate()
		{
			base.OnActivate();
			ToolEventSenderArgs args = new ToolEventSenderArgs(null);
			FireOnActivate(this, args);
		}

		public override void OnDeactivate()
		{
			base.OnDeactivate();
			ToolEventSenderArgs args = new ToolEventSenderArgs(null);
			FireOnDeactivate(this, args);
		}

		public override void OnDataReceived(Tool.Result result)
		{
			base.OnDataReceived(result);
			ToolEventSenderArgs args = new ToolEventSenderArgs(null);
			FireOnDataReceived(this, args);
		}
		
		/// <summary>
		/// Leaving the view neither ends nor changes the tool, and base handling is skipped.
		/// </summary>
		public override Tool.Result OnMouseLeave(object sender, EventArgs e, IViewMapGeo viewMap)
		{
			return Result.GoOn;
		}

		public override Tool.Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
		{
			// All views are invalidated before the base handles the release, so every mouse up
			// causes a redraw.
			UpdateAllViews(ViewUpdateReason.InvalidateView);
			return base.OnMouseUp(sender, e, viewMap, contextMenu);
		}
		#endregion
		
		#region protected members
		protected Tool.Result LeaveObject()
		{
			// The result object is this tool itself rather than a picked element, so the receiver
			// can read its selection state.
			base.ResultingObject = this;
			return Tool.Result.Object;
		}
		#endregion protected

		#region properties
		public bool IsCursor
		{
			get
			{
				return m_bIsCursor;
			}
			set
			{
				m_bIsCursor = value;
			}
		}

		public int SelectionCount
		{
			get
			{
				return m_iSelCount;
			}
			set
			{
				m_iSelCount = value;
			}
		}

		public bool ShiftSelectionActive
		{
			get
			{
				return m_bShiftSelectionActive;
			}
			set
			{
				m_bShiftSelectionActive = value;
			}
		}

		/// <summary>
		/// True for zero selections as well as for two or more; only a count of exactly one counts
		/// as single.
		/// </summary>
		protected bool MultiSelect
		{
			get
			{
				return !(SelectionCount == 1);
			}
		}

		internal bool NothingSelected
		{
			get
			{
				return SelectionCount == 0;
			}
		}

		public int Step
		{
			get
			{
				return m_iStep;
			}
			set
			{
				m_iStep = value;
			}
		}

		public ToolNestable Parent
		{
			get
			{
				return m_cParent;
			}
			set
			{
				m_cParent = value;
			}
		}

		protected TypeList SelTypeList
		{
			get
			{
				return m_cSelObjTypes;
			}
		}
		#endregion
		
		#region members

		private bool m_bIsCursor = true;
		private ToolNestable m_cParent;
		private int m_iStep;
		private int m_iSelCount;
		private bool m_bShiftSelectionActive;
		/// <summary>
		/// Null means no type filter; only the type-list constructor sets it, and SelTypeList
		/// exposes it read-only.
		/// </summary>
		private TypeList m_cSelObjTypes;
		#endregion
	}
}
