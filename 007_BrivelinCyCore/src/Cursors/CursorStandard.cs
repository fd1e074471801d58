/*
 * Draws the basic cursor shapes picked by a CursorType value: a cross wire, a rubber line or open
 * polyline from the tool's collected points to the pointer, or a rectangle from the first point to
 * the pointer. Draw lets the base Cursor draw first, then adds the shape for the current type. The
 * type and the cross-wire option can be changed at any time and take effect on the next Draw.
 * Derived cursors call this Draw before adding their own lines.
 */
#region USING_DIRECTIVES

using System.Drawing;
using Brivelin.CyMath;
using Brivelin.CyCore.Tools;

#endregion // USING_DIRECTIVES


namespace Brivelin.CyCore.Cursors
{
    #region CLASS CursorStandard

    public class CursorStandard : Cursor
    {
        /// <summary>
        /// Several names share values, so the switch in Draw treats them as the same shape. Select
        /// and Cross equal CrossWire (1); MeasureRuler, polyLineToCursor and Polygon equal
        /// RubberLine (2); MoveObject equals RubberArrow (3). Paint has no explicit value, so it is
        /// one more than MoveObject, 4, which equals Rectangle and is drawn as a rectangle.
        /// </summary>
        public enum CursorType
        {
            None,
            CrossWire,
            RubberLine,
            RubberArrow,
            Rectangle,
            // names of another version 024 uses
            Select = CrossWire,
            MeasureRuler = RubberLine,
            polyLineToCursor = RubberLine,
            Polygon = RubberLine,
            MoveObject = RubberArrow,
            Paint,
            // names of another version 024 uses
            Cross = CrossWire
        }

        /// <summary>
        /// Picks the branch in Draw; None has no branch, so only the base drawing appears.
        /// </summary>
        protected CursorType cursorType;
        /// <summary>
        /// Adds the cross wire to the rubber-line, rubber-arrow and rectangle shapes; CrossWire
        /// draws its cross whatever this flag says.
        /// </summary>
        protected bool cursorCrossWireAlways = true;

        /// <summary>
        /// Constructor
        /// </summary>
        public CursorStandard(Tool tool, CursorType cursorType)
            : base(tool)
        {
            this.cursorType = cursorType;
        }

        /// <summary>
        /// Draw.
        /// </summary>
        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            base.Draw(graphics, viewMap, point);

            Point p2 = viewMap.WCtoDC(point);

            using (GdiXorDrawing xdraw = new GdiXorDrawing(graphics, lineWidth, lineColor))
            {
                switch (cursorType)
                {
                    // RubberArrow is drawn exactly like RubberLine. For a two-point tool, one line
                    // runs from its start point to the pointer once at least one point has been
                    // collected.
                    case CursorType.RubberArrow:
                    case CursorType.RubberLine:
                        ToolTwoPoints toolTwo = Tool as ToolTwoPoints;
                        if (toolTwo != null)
                        {
                            if (toolTwo.Count > 0)
                            {
                                Point p1 = viewMap.WCtoDC(toolTwo.StartPoint);
                                xdraw.DrawLine(p1, p2);
                            }
                        }

                        // For an N-point tool, consecutive points are joined and the last is
                        // joined to the pointer, giving an open polyline. Points A, B and C give
                        // A-B, B-C and C-pointer, with no closing segment back to A.
                        ToolNPoints toolN = Tool as ToolNPoints;
                        if (toolN != null && toolN.Count > 0)
                        {
                            for (int i = 0; i < toolN.Count; i++)
                            {
                                Point p1 = viewMap.WCtoDC(toolN.Points[i]);

                                // Handle the end case for the last point in the Polygon.
                                if (i == toolN.Count - 1)
                                {
                                    xdraw.DrawLine(p1, p2);
                                }
                                else
                                {
                                    Point p11 = viewMap.WCtoDC(toolN.Points[i + 1]);
                                    xdraw.DrawLine(p1, p11);
                                }
                            }
                        }

                        if (cursorCrossWireAlways == true)
                        {
                            // Strokes are 20 pixels long, 10 on either side of the pointer,
                            // reusing the two Point variables for the horizontal one.
                            Point p11 = new Point(p2.X, p2.Y - 10);
                            Point p21 = new Point(p2.X, p2.Y + 10);
                            xdraw.DrawLine(p11, p21);

                            p11.X = p2.X - 10;
                            p11.Y = p2.Y;
                            p21.X = p2.X + 10;
                            p21.Y = p2.Y;
                            xdraw.DrawLine(p11, p21);
                        }
                        break;
                    case CursorType.Rectangle:
                        // The rectangle appears only while exactly one point has been collected;
                        // with none, or two or more, only the optional cross wire shows.
                        ToolNPoints toolNR = Tool as ToolNPoints;
                        if (toolNR != null && toolNR.Count == 1)
                        {
                            Point p1 = viewMap.WCtoDC(toolNR.StartPoint);
                            xdraw.DrawRectangle(p1, p2);
                        }

                        if (cursorCrossWireAlways == true)
                        {
                            Point p11 = new Point(p2.X, p2.Y - 10);
                            Point p21 = new Point(p2.X, p2.Y + 10);
                            xdraw.DrawLine(p11, p21);

                            p11.X = p2.X - 10;
                            p11.Y = p2.Y;
                            p21.X = p2.X + 10;
                            p21.Y = p2.Y;
                            xdraw.DrawLine(p11, p21);
                        }
                        break;
                    // Drawn for this type whether or not the cross-wire flag is set.
                    case CursorType.CrossWire:
                        {
                            Point p11 = new Point(p2.X, p2.Y - 10);
                            Point p21 = new Point(p2.X, p2.Y + 10);
                            xdraw.DrawLine(p11, p21);

                            p11.X = p2.X - 10;
                            p11.Y = p2.Y;
                            p21.X = p2.X + 10;
                            p21.Y = p2.Y;
                            xdraw.DrawLine(p11, p21);
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// CursorType. One of <see cref="CursorType"/>
        /// </summary>
        public CursorType TypeOfCursor
        {
            get
            {
                return cursorType;
            }
            set
            {
                cursorType = value;
            }
        }


        /// <summary>
        /// Draw cross wire always.
        /// </summary>
        public bool DrawCrossWireAlways
        {
            get
            {
                return cursorCrossWireAlways;
            }
            set
            {
                cursorCrossWireAlways = value;
            }
        }
    }
    #endregion // CLASS CursorStandard
}
