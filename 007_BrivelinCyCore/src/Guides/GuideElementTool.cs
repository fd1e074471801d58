/*
 * Wraps one of the guide input tools (GuideRectTool, GuideCircleTool, GuideEllipseTool or
 * GuideArcTool) together with the guide type it produces and the 2D view manager taken from
 * StartViewMap at construction. Each constructor settles the type, builds the matching input tool
 * with its point count, and leaves the wrapper's own cursor unset. The three values are then only
 * read through properties. A type argument that does not match a constructor's shape is replaced
 * by that shape, and the shape subtype by a fixed default.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Guides;
using Brivelin.CyMath;

namespace Brivelin.CyCore.Guides
{
    public class GuideElementTool : Brivelin.CyCore.Tools.Tool
    {
        // -------
        // MEMBERS
        // -------

        private readonly GuideType guideType;
        private readonly Brivelin.CyCore.Tools.Tool inputTool;
        private readonly Brivelin.CyCore.Tools.ToolCircle.CircleType circleType;
        private readonly Brivelin.CyCore.Tools.ToolEllipse.EllipseType ellipseType;
        private readonly Brivelin.CyCore.Tools.ToolArc.ArcType arcType;
        /// <summary>
        /// Null when the start view map's manager is not a ViewMan2D, because it is obtained with
        /// an as-cast.
        /// </summary>
        private readonly ViewMan2D vMan;

        // ------------
        // CONSTRUCTORS
        // ------------

        public GuideElementTool(Document doc, BFoil foil, string undoText)
            : base(doc, foil, undoText, null, ExclusiveMode.Exclusive)
        {
            // The parameterless form always builds a rectangle guide entered with two corner
            // points.
            this.guideType = GuideType.Rectangle;
            this.vMan = StartViewMap.ViewMan as ViewMan2D;
            this.inputTool = new GuideRectTool(doc, foil, undoText, 2, Brivelin.CyCore.Tools.ToolRectangle.RectType.TwoPoints);
            this.cursor = null;
        }

        public GuideElementTool(Document doc, BFoil foil, string undoText, GuideType GuideType, Brivelin.CyCore.Tools.ToolCircle.CircleType cType)
            : base(doc, foil, undoText, null, ExclusiveMode.Exclusive)
        {
            this.guideType = GuideType;
            this.vMan = StartViewMap.ViewMan as ViewMan2D;

            // When the caller's type is not Circle, the type is still forced to Circle, and cType
            // is ignored in favour of TwoPointsDiameter.
            if (this.guideType != Brivelin.CyCore.Guides.GuideType.Circle)
            {
                this.guideType = Brivelin.CyCore.Guides.GuideType.Circle;
                this.circleType = Brivelin.CyCore.Tools.ToolCircle.CircleType.TwoPointsDiameter;
            }
            else
                this.circleType = cType;

            // A three-point circle collects three points; every other circle type collects two,
            // e.g. TwoPointsDiameter takes 2.
            if (this.circleType == Brivelin.CyCore.Tools.ToolCircle.CircleType.ThreePoints)
            {
                this.inputTool = new GuideCircleTool(doc, foil, undoText, 3, this.circleType, false);
            }
            else
            {
                this.inputTool = new GuideCircleTool(doc, foil, undoText, 2, this.circleType, false);
            }

            this.cursor = null;
        }

        public GuideElementTool(Document doc, BFoil foil, string undoText, GuideType GuideType, Brivelin.CyCore.Tools.ToolEllipse.EllipseType eType)
            : base(doc, foil, undoText, null, ExclusiveMode.Exclusive)
        {
            this.guideType = GuideType;
            this.vMan = StartViewMap.ViewMan as ViewMan2D;

            // Same rule as the circle constructor: a non-Ellipse type becomes Ellipse with
            // TwoPointsDiameter, and eType is dropped.
            if (this.guideType != Brivelin.CyCore.Guides.GuideType.Ellipse)
            {
                this.guideType = Brivelin.CyCore.Guides.GuideType.Ellipse;
                this.ellipseType = Brivelin.CyCore.Tools.ToolEllipse.EllipseType.TwoPointsDiameter;
            }
            else
                this.ellipseType = eType;

            // Only the three-point ellipse collects three points; every other ellipse type collects two.
            this.inputTool = new GuideEllipseTool(doc, foil, undoText, this.ellipseType == Brivelin.CyCore.Tools.ToolEllipse.EllipseType.ThreePoints ? 3 : 2, this.ellipseType, false);
            this.cursor = null;
        }

        public GuideElementTool(Document doc, BFoil foil, string undoText, GuideType GuideType, Brivelin.CyCore.Tools.ToolArc.ArcType aType, bool ac)
            : base(doc, foil, undoText, null, ExclusiveMode.Exclusive)
        {
            this.guideType = GuideType;
            this.vMan = StartViewMap.ViewMan as ViewMan2D;

            // A non-Arc type becomes Arc with ThreePoints, discarding aType.
            if (this.guideType != Brivelin.CyCore.Guides.GuideType.Arc)
            {
                this.guideType = Brivelin.CyCore.Guides.GuideType.Arc;
                this.arcType = Brivelin.CyCore.Tools.ToolArc.ArcType.ThreePoints;
            }
            else
                this.arcType = aType;

            // Every arc type collects three points, and ac is passed to the arc tool unchanged.
            this.inputTool = new GuideArcTool(doc, foil, undoText, 3, this.arcType, ac);
            this.cursor = null;
        }

        // ----------
        // PROPERTIES
        // ----------

        public GuideType Type
        {
            get { return guideType; }
        }

        /// <summary>
        /// This is the tool that actually takes the points; the wrapper carries it without adding
        /// behaviour.
        /// </summary>
        public Brivelin.CyCore.Tools.Tool InputTool
        {
            get { return this.inputTool; }
        }

        public ViewMan2D StartViewMan
        {
            get { return this.vMan; }
        }
    }
}
