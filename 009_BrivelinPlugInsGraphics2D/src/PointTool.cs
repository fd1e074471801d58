/*
 * Provides a one-point tool that places a BasePoint at the transferred position. It uses
 * Point2DProperties found among the application's base properties or, if none are registered,
 * created fresh. Each transferred position places one point and ends the step with Done.
 */
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using static Brivelin.CyCore.Application;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Serialization;

using Brivelin.CyCore.Graphics2D;


namespace Brivelin.PlugIns.Graphics2D
{
    public class PointTool : ToolOnePoint
    {
        private readonly Point2DProperties ptProps;

        public PointTool(Document doc, BFoil foil, string undoText) :
            base(doc, foil, undoText, null, ExclusiveMode.Exclusive)
        {
            restrictToWorkingPlane = false;
            ptProps = (Point2DProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(BasePoint), 0);
            if (ptProps == null)
            {
                ptProps = new Point2DProperties(typeof(BasePoint), 0);
            }
        }


        /// <summary>
        /// Places a point for the transferred position and always reports Done, whatever the base
        /// call returned.
        /// </summary>
        protected override Tool.Result TransferPoint(Vector3 point)
        {
            Tool.Result retVal = base.TransferPoint(point);
            PlacePoint();
            return Tool.Result.Done;
        }

        /// <summary>
        /// Exposes only the point properties, in a new list built on each read.
        /// </summary>
        public override BasePropertiesCollList Properties
        {
            get
            {
                BasePropertiesCollList propsColl = new BasePropertiesCollList();
                int dummy = propsColl.Add(ptProps);
                return propsColl;
            }
        }
        private void PlacePoint()
        {
            // Clears the tool cursor from every view before the point is added.
            UpdateAllViews(ViewUpdateReason.ClearCursor);

            bool viewSpecific = false;
            // View-specific placement follows the starting 2D view manager's preference; any other
            // view manager gives a shared point.
            ViewMan2D man2D = startViewMap.ViewMan as ViewMan2D;
            if (man2D != null)
            {
                viewSpecific = man2D.PrefersViewSpecific;
            }

            BasePoint point = new BasePoint(document, viewSpecific, new Vector3(this.CurrentPoint), ptProps);

            // View-specific points go exclusively into the starting view map; others are inserted
            // on the tool's foil.
            if (point.IsViewSpecific)
            {
                document.InsertExclusively(point, startViewMap, undoText);
                return;
            }
            document.Insert(point, foil, undoText);
       }
    }
}
