/*
 * Nested tool that returns the midpoint of two picked points. ToolTwoPoints does the picking and
 * keeps startPoint and count; this class adds the midpoint once count reaches 2. Every step is
 * also sent through the static OnToolMidPointEvent, so outside code can follow each step of any
 * ToolMidPoint instance. On initCursor a handler runs before the default CursorMidPoint is
 * created.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Cursors.PointConstruction;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;


namespace Brivelin.CyCore.Tools.PointConstruction
{
	/// <summary>
	/// Zum Aufbau eines Tools sind 2 Schritte notwendig
	///		Schritt 1: bestimmen welcher Punkt benötigt wird.
	///		Schritt 2: Mit diesem Punkt das eigentliche Tool-Verhalten durchführen.
	/// </summary>
	public class ToolMidPoint : ToolTwoPoints
	{
		/// <summary>
		/// Konstruktor
		///		Wird bei Done durch Push wieder auf den Stack gelegt und es wird refesht
		/// </summary>
		public ToolMidPoint(Tool tool, Document doc, BFoil foil, string undoText) : base(doc, foil, undoText, null, Tool.ExclusiveMode.Nestable)
		{
            this.restrictToWorkingPlane = false;
			this.parentTool = tool;
            // Handlers get initCursor first; the default CursorMidPoint is created only if cursor
            // is still null after the event.
            if (OnToolMidPointEvent != null)
            {
                OnToolMidPointEvent(this, new ToolMidPoint.EventHandlerArgs(ToolMidPoint.eEventType.initCursor, null, false, null));
            }
            if (cursor == null)
            {
                cursor = new CursorMidPoint(this, CursorStandard.CursorType.RubberLine);
            }
		}

        public delegate void ToolMidPointEventHandler(object sender, ToolMidPoint.EventHandlerArgs args);

        public enum eEventType
        {
            nothing,
            modifyCursorOnReplace,
            transferPoint,
            finished,
            mouseMove,
            mouseMoved,
            initCursor
        }
        /// <summary>
        /// Fields are filled by event type: point for transferPoint and for finished raised from
        /// TransferPoint, finshedAborted for finished raised from Finish, and viewMap for
        /// modifyCursorOnReplace and the two mouse events.
        /// </summary>
        public class EventHandlerArgs
        {
            public ToolMidPoint.eEventType type;
            public Vector3 point;    // für transferPoint
            public bool finshedAborted; // für finished
            // für ModifyCursorOnPoint
            public IViewMapGeo viewMap;

            public EventHandlerArgs(ToolMidPoint.eEventType t, Vector3 point, bool finshedAborted, IViewMapGeo viewMap)
            {
                this.type = t;
                this.point = point;
                this.finshedAborted = finshedAborted;
                this.viewMap = viewMap;
            }
        }

        /// <summary>
        /// Static, so one handler receives events from every instance; the sender argument tells
        /// them apart.
        /// </summary>
        public static event ToolMidPoint.ToolMidPointEventHandler OnToolMidPointEvent;
		/// <summary>
		/// Durch diese Funktion kann die Cursordarstellung kontrolliert werden
		/// </summary>
		/// <param name="viewMap"></param>
		
		public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
		{	
			// The base runs first, so handlers see the cursor after its update.
			base.ModifyCursorOnReplace(viewMap);	
			
			if (OnToolMidPointEvent != null)
			{
				OnToolMidPointEvent(this, new ToolMidPoint.EventHandlerArgs(ToolMidPoint.eEventType.modifyCursorOnReplace, null, false, viewMap));				
			}
		}
		
		public override Tool.Result Finish(bool aborted)
		{
			// finished is raised before base.Finish, with a null point and the aborted flag in
			// finshedAborted.
			if (OnToolMidPointEvent != null)
			{
				OnToolMidPointEvent(this, new ToolMidPoint.EventHandlerArgs(ToolMidPoint.eEventType.finished, null, aborted, null));
			}
			return base.Finish(aborted);
		}
		
		public override Tool.Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
		{
			try
			{
				// mouseMove is raised before the base handling and mouseMoved after it.
				if (OnToolMidPointEvent != null)
				{
					OnToolMidPointEvent(this, new ToolMidPoint.EventHandlerArgs(ToolMidPoint.eEventType.mouseMove, null, false, viewMap));
				}
				Tool.Result res = base.OnMouseMove(sender, e, viewMap);
				if (OnToolMidPointEvent != null)
				{
					OnToolMidPointEvent(this, new ToolMidPoint.EventHandlerArgs(ToolMidPoint.eEventType.mouseMoved, null, false, viewMap));
				}
				return res;
			}
			#pragma warning disable 168
			catch (Exception ex)
			#pragma warning restore 168
			{
				// Any exception from a handler or from the base is logged with its stack trace,
				// and the tool goes on with GoOn.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return Tool.Result.GoOn;
			}
		}
		
        protected override Tool.Result TransferPoint(Vector3 point)
        {
			if (OnToolMidPointEvent != null)
			{
                OnToolMidPointEvent(this, new ToolMidPoint.EventHandlerArgs(ToolMidPoint.eEventType.transferPoint, point, false, null));				
			}
			// The result of base.TransferPoint is ignored; the count it leaves decides whether
			// both points are in.
			base.TransferPoint(point);
			if (this.count >= 2)
			{
				// startPoint.MidPoint(point) becomes currentPoint, the value handed back with
				// Result.Point; handlers get it in a finished event.
				this.currentPoint = this.startPoint.MidPoint(point);
				if (OnToolMidPointEvent != null)
				{
					OnToolMidPointEvent(this, new ToolMidPoint.EventHandlerArgs(ToolMidPoint.eEventType.finished, this.currentPoint, false, null));				
				}
				return Result.Point;
			}            
			return Result.GoOn;
        }


        /// <summary>
        /// Returned by ParentTool; it is not used inside this class.
        /// </summary>
        private Tool parentTool;
        public Tool ParentTool
        {
            get
            {
                return this.parentTool;
            }
        }
    }
}
