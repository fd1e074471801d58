using System;
using System.Windows.Forms;
using System.Drawing;

using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo.Windows.Forms;

namespace Brivelin.CyCore.Measuring
{
	#region MeasuringTool

	/// <summary>
	/// Tool for measuring distances between two points or between a line and a point.
	/// </summary>
	public class MeasuringTool : ToolTwoPoints
	{
		private MeasuringProperties properties = null;
		private MeasuringType measuringType = MeasuringType.Simple;
		
		private Point p1;
		private Point p2;
		private int height;
		private int width;
		private Line3 lineForSnap;
		private Vector3 lineForSnapDirection;
		
		public MeasuringTool(Document doc, BFoil foil, string undoText, Brivelin.CyCore.Cursors.Cursor cursor, Tool.ExclusiveMode exclusiveMode, MeasuringType measuringType) : base(doc, foil, undoText, cursor, exclusiveMode)
		{
			restrictToWorkingPlane = false;
			this.measuringType = measuringType;
			p2 = new Point(0,0);
			p1 = new Point(0,0);
			width = 0;
			height = 0;

			// Falls back to fresh default properties when no base properties are registered for
			// BMeasuring.
			this.properties = (MeasuringProperties) Application.BaseProps.FindBaseProperties(typeof(BMeasuring),0);
			if (this.properties == null) this.properties = new MeasuringProperties();
			// The handler clears measurements before each document write; OnDeactivate detaches it
			// again.
			Application.DocManager.DocumentWriting += new DocumentCancelEventHandler(OnDocumentWriting);
			if (cursor == null) CreateCursor();
		}

		private void OnDocumentWriting(DocumentCancelEventArgs e)
		{
			DeleteAllEmptyMeasuring();
		}

		/// <summary>
		/// Removes every BMeasuring on the target foil, not only the ones this tool inserted. When
		/// the start view prefers view-specific objects, its view foil is searched instead of the
		/// tool's foil.
		/// </summary>
		private void DeleteAllEmptyMeasuring()
		{
			// disable views while manipulating the document
			bool viewMansDisabled = document.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);

			try
			{
				BaseObjectCollList list = new BaseObjectCollList();
                
				BFoil foil = this.foil;
				BaseObjectCollList baseObjectList = foil.BaseObjectList;

				ViewMap2D startViewMap2 = this.startViewMap as ViewMap2D;
				if (startViewMap2 != null)
				{
                    if (startViewMap2.ViewMan.PrefersViewSpecific) 
						foil = startViewMap2.ViewFoil;
				}

				if (foil != null)
					baseObjectList = foil.BaseObjectList;

				foreach (BaseObject obj in baseObjectList)
				{
					BMeasuring measure = obj as BMeasuring;
					if (measure != null) 
					{
						list.Add(measure);
					}
				}

				// Removal is not recorded for undo, matching the insertion in InsertMeasuring.
				document.Remove(list, Brivelin.CyCore.Document.UndoMode.None);
			}
			finally
			{
				if (viewMansDisabled)
					document.EnableAllViewMans(true);
			}		
		}

		private void InsertMeasuring()
		{
			// clear cursor over all views
			this.UpdateAllViews(ViewUpdateReason.ClearCursor);

			// View-specific placement follows the view where the first point was picked, not the
			// current view.
			ViewMan2D viewMan2 = this.startViewMap.ViewMan as ViewMan2D;
            bool prefersViewSpecific = viewMan2 != null && viewMan2.PrefersViewSpecific;

			if (this.currentViewMap is ViewMap2D)
			{
                BMeasuring measurement = new BMeasuring(document, prefersViewSpecific, startPoint, currentPoint, measuringType, properties);
				// View-specific measurements go into the start view only; the others go onto the
				// tool's foil.
				if (measurement.IsViewSpecific) 
					this.document.InsertExclusively(measurement, this.startViewMap, Brivelin.CyCore.Document.UndoMode.None);
				else this.document.Insert(measurement, this.foil, Brivelin.CyCore.Document.UndoMode.None);
			}
		}



		public virtual void CreateCursor()
		{
			this.cursor = new CursorMeasuring(this);
		}
        
		public override void OnDeactivate()
		{
			DeleteAllEmptyMeasuring();
			Application.DocManager.DocumentWriting -= new DocumentCancelEventHandler(OnDocumentWriting);
			base.OnDeactivate();
		}

		public override Result Finish(bool aborted)
		{
			DeleteAllEmptyMeasuring();

			return base.Finish(aborted);
		}

		public override Result OnMouseDown(object sender, MouseEventArgs e, IViewMapGeo viewMap)
		{
			// The first point is taken in the active view map, which is kept as startViewMap for
			// insertion and cleanup.
			if (this.Count == 0)
			{
				// memorize startViewMap
				IViewMap globalCoordViewMap = Application.ActiveViewMap;
				this.startViewMap = globalCoordViewMap;
				return base.OnMouseDown(sender, e, globalCoordViewMap as IViewMapGeo);
			}
			else
				return base.OnMouseDown(sender, e, viewMap);
		}


		protected override Result TransferPoint(Vector3 point)
		{
			Result res = base.TransferPoint(point);

			// In LinePoint mode the first pick must snap to a line; otherwise count is reset to 0
			// and the point is discarded.
			if( this.measuringType == MeasuringType.LinePoint )
			{
				if (this.count == 1)
				{
					ViewMap2D viewMap = this.currentViewMap as ViewMap2D;
					if (viewMap == null) return Tool.Result.GoOn;

					// get line to snap to
					if (null == this.lineForSnap)
					{
						if (this.snapInfo != null)
						{			
							if ((this.snapInfo.Count >0) && (SnapData.SnapType.Line == this.snapInfo[0].Type))
							{
                                Line2 snapLineView = this.snapInfo[0].SnapLine;
                                // The snapped line is stored in model coordinates by mapping both
                                // view endpoints through M.
                                lineForSnap = new Line3(viewMap.ViewManCtoWorldC(snapLineView.p1), viewMap.ViewManCtoWorldC(snapLineView.p2));

								ViewMan2D viewMan2 = viewMap.ViewMan as ViewMan2D;
								if (viewMan2 == null) return Tool.Result.GoOn;
                                
								lineForSnap.PerpendicularPoint(point);

								// Perpendicular to the line within the view plane: cross product
								// of the plane normal and the line direction.
								lineForSnapDirection = Vector3.CrossProduct(viewMan2.ViewPlane.Normal, lineForSnap.GetDirection(true));

								UpdateAllViews(ViewUpdateReason.DrawCursor);
							}
							else
							{			// setback to ui property mode
								count = 0;
								return Tool.Result.GoOn;
							}
						}
						else
						{			// setback to ui property mode
							count = 0;
							return Tool.Result.GoOn;
						}
					}
				}
			}

			// Once both points are in, non-permanent measurements are cleared first so only the
			// newest one stays, then the new one is inserted and the tool resets for the next
			// pair.
			if (this.Count >= 2)
			{
				// remove all unsued line measuring objects in doc
				if (!this.properties.Permanent)
					this.DeleteAllEmptyMeasuring();

				InsertMeasuring();

				if (this.lineForSnap != null)
					this.lineForSnap = null;

				count = 0;
			}

			return Tool.Result.GoOn;
		}
		#region elements to draw an arrow for kind linePoint
		public void SetInvRect(SizeF size, Point pos)
		{
			// Shifts the previous position into p1 so p1 and p2 hold the last two positions.
			this.p1 = this.p2;
			this.p2 = pos;
			this.height = (int)size.Height;
			this.width = (int)size.Width;
		}
		#endregion

		#region ICommandable Members

		public override void Menu_PropertiesClick(object sender, DialogEventArgs e)
		{
			base.Menu_PropertiesClick (sender, e);
		}

		#endregion

		public override BasePropertiesCollList Properties
		{
			get { return new BasePropertiesCollList() { properties }; }
		}
		public MeasuringProperties Props
		{
			get { return properties; }
		}

		public MeasuringType Type
		{
			get { return measuringType; }
			set { measuringType = value; }
		}

		public Line3 SnapLine
		{
			get { return lineForSnap; }
			set { lineForSnap = value; }
		}
		public Vector3 Direction
		{
			get { return lineForSnapDirection; }
		}
    }

	#endregion
}
