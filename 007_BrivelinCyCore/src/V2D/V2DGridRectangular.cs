/*
 * Draws and snaps to a rectangular lattice of points spaced stepX by stepY and anchored at origin.
 * Draw and DrawSelected pick a color and pass it to DrawGridRectangular, which plots each lattice
 * point in the visible area as a one-pixel mark. SnapToPoint finds the lattice point nearest a
 * given point within the viewport, and SelectByPoint reuses it to report a hit and its distance.
 * Both drawing and snapping give up when neighbouring points would be closer than minPixelDistance
 * pixels on screen. Bounds are an empty box and Transform does nothing, so the lattice keeps its
 * world position and spacing.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.CyCore.Settings;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Drawing;

namespace Brivelin.CyCore.V2D
{
    /// <summary>Implements a 2D rectangular grid.</summary>
    [Serializable]
    public class V2DGridRectangular : V2DObject
    {
        //	*****
        //	*	PROTECTED
        protected V2DGridRectangular(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Reads under the same keys GetObjectData writes; the marker properties come back as
            // their own deserialized object.
            origin = (Vector2)info.GetValue(KeyManager.Key(51), typeof(Vector2));
            stepX = (double)info.GetValue(KeyManager.Key(60), typeof(double));
            stepY = (double)info.GetValue(KeyManager.Key(61), typeof(double));
            markerProperties = (MarkerProperties)info.GetValue(KeyManager.Key(62), typeof(MarkerProperties));
        }

        //	*****
        //	*	PUBLIC
        public V2DGridRectangular(Vector2 origin, double stepX, double stepY, 
            MarkerProperties markerProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(behaviorFlags)
        {
            this.origin = origin;
            this.stepX = stepX;
            this.stepY = stepY;
            this.markerProperties = markerProperties;
        }
        public V2DGridRectangular(V2DGridRectangular source)
            : base(source)
        {
            origin = source.origin;
            stepX = source.stepX;
            stepY = source.stepY;
            markerProperties = source.markerProperties;
        }

        public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
        {
            // An empty box: the grid has no extent of its own.
            return new V2DBoundingBox(new BBox2());
        }

        public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
        {
            return GetBoundingBox(viewMan, viewMap);
        }

        public override Line2List GetLines()
        {
            return null;
        }

        /// <summary>
        /// A grid is a drawing aid of the view, not an object of the document, so it yields none.
        /// </summary>
        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
        {
            return null;
        }

        /// <summary>
        /// Draws the grid points in 2D space.
        /// </summary>
        /// <param name="viewMap">The view mapper to use.</param>
        /// <param name="graphics">The rendering area.</param>
        /// <param name="color">The color of the grid points.</param>
        private void DrawGridRectangular(ViewMap2D viewMap, Graphics graphics, Color color)
        {
            // The grid is never drawn while printing.
            if (Application.IsPrinting)
                return;

            if (Visible)
            {
                using (GdiDrawing gdiDrawing = new GdiDrawing(graphics, 1, GdiDrawing.RGB(color.R, color.G, color.B)))
                {
                    Vector2 min;
                    Vector2 max;

                    // A clip box, when set, limits the points to that area; otherwise the whole
                    // viewport in view coordinates is used.
                    if (viewMap.ClipBox != null)
                    {
                        min = viewMap.ClipBox.min;
                        max = viewMap.ClipBox.max;
                    }
                    else
                    {
                        viewMap.ViewPortViewManC(out min, out max);
                    }
                    // Sorts the corners so that ll is lower-left and ur upper-right, even if min
                    // and max arrive swapped.
                    Vector2 ll = new Vector2(Util.Min(min.x, max.x), Util.Min(min.y, max.y));
                    Vector2 ur = new Vector2(Util.Max(min.x, max.x), Util.Max(min.y, max.y));
                    // Widens the area by one step plus a small margin so points just outside an
                    // edge are still plotted.
                    ll.x -= stepX + 0.01;
                    ll.y -= stepY + 0.01;
                    ur.x += stepX + 0.01;
                    ur.y += stepY + 0.01;

                    double dx = Math.Abs(ur.x - ll.x);
                    double dy = Math.Abs(ur.y - ll.y);
                    Point ll2 = viewMap.ViewManCtoDC(ll);
                    Point ur2 = viewMap.ViewManCtoDC(ur);
        
                    int dxP = Math.Abs(ur2.X - ll2.X);
                    int dyP = Math.Abs(ur2.Y - ll2.Y);

                    // A zero-size area would make the step counts below zero and the pixel spacing
                    // a division by zero.
                    if (dx == 0.0 || dy == 0.0)
                        return;
                    // Pixels between neighbouring points: the device width divided by the number
                    // of steps across. For example, 100 units wide, stepX 10 and 50 pixels gives
                    // 50 / 10 = 5, which is below minPixelDistance, so nothing is drawn.
                    int gbDxP = Util.RoundToInt(dxP/(dx/stepX));
                    int gbDyP = Util.RoundToInt(dyP/(dy/stepY));

                    if (Math.Abs(gbDxP) < minPixelDistance || Math.Abs(gbDyP) < minPixelDistance)
                        return;

                    // Draw grid lines!
                    double x;
                    double y;
                    // Four walks cover the area from origin outward: columns at origin and to its
                    // left, then columns to its right, and in each column rows at origin and
                    // below, then rows above. Each loop stops after 10000 passes at most.
                    int loopCounter = 0;
                    for (x = origin.x; x >= ll.x && loopCounter < 10000; x -= stepX)
                    {
                        loopCounter++;
                        // A column right of ur is skipped, but the walk keeps going left toward
                        // the area.
                        if (x <= ur.x)
                        {
                            int loopCounter2 = 0;
                            for (y = origin.y; y >= ll.y && loopCounter2 < 10000; y -= stepY)
                            {
                                loopCounter2++;
                                if (y <= ur.y)
                                {
                                    Point dcPos = viewMap.ViewManCtoDC(new Vector2(x, y));
                                    // Each point is drawn as a one-pixel horizontal segment.
                                    gdiDrawing.DrawLine(dcPos.X, dcPos.Y, dcPos.X + 1, dcPos.Y);
                                }
                            }
                            for (y = origin.y + stepY, loopCounter2 = 0; y <= ur.y && loopCounter2 < 10000; y += stepY)
                            {
                                loopCounter2++;
                                if (y >= ll.y)
                                {
                                    Point dcPos = viewMap.ViewManCtoDC(new Vector2(x, y));
                                    gdiDrawing.DrawLine(dcPos.X, dcPos.Y, dcPos.X + 1, dcPos.Y);
                                }
                            }
                        }
                    }
                    // Starts one step right of origin so the origin column is not drawn twice.
                    for (x = origin.x + stepX, loopCounter = 0; x <= ur.x && loopCounter < 10000; x += stepX)
                    {
                        loopCounter++;
                        if (x >= ll.x)
                        {
                            int loopCounter2 = 0;
                            for (y = origin.y; y >= ll.y && loopCounter2 < 10000; y -= stepY)
                            {
                                loopCounter2++;
                                if (y <= ur.y)
                                {
                                    Point dcPos = viewMap.ViewManCtoDC(new Vector2(x, y));
                                    gdiDrawing.DrawLine(dcPos.X, dcPos.Y, dcPos.X + 1, dcPos.Y);
                                }
                            }
                            loopCounter2 = 0;
                            for (y = origin.y + stepY; y <= ur.y && loopCounter2 < 10000; y += stepY)
                            {
                                loopCounter2++;
                                if (y >= ll.y)
                                {
                                    Point dcPos = viewMap.ViewManCtoDC(new Vector2(x, y));
                                    gdiDrawing.DrawLine(dcPos.X, dcPos.Y, dcPos.X + 1, dcPos.Y);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>Overloaded to make debugging easier.
        /// Draws a collection of 2D entities on the screen. This method uses the graphics object passed
        /// into the method to draw the entity.</summary>
        /// <param name="viewMap">View map to use.</param>
        /// <param name="graphics">Rendering area.</param>
        public override void Draw(ViewMap2D viewMap, Graphics graphics, V2DObjectDrawingFlags drawingFlags)
        {
            if (Visible)
            {
                // Passes whenever DrawSelectedOnly is clear; when it is set, only
                // DrawHighlightedOnly with a highlighted owner lets the grid through.
                if (DrawSelectedOnly == false 
                    || (DrawHighlightedOnly == true && owner != null && owner.IsHighlighted == true))
                {
                    // With DrawHighlightedOnly set, an owner that exists but is not highlighted
                    // stops drawing; a null owner does not.
                    if (DrawHighlightedOnly == true && owner != null && owner.IsHighlighted == false)
                        return;

                    Color markerColor = markerProperties.MarkerColor;
                    // Highlighted replaces the marker color, and Pale is applied afterwards, so a
                    // grid that is both gets a paled highlight color.
                    if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Highlighted))
                    {
                        markerColor = DrawUtil.HighlightColor;
                    }
                    if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Pale))
                    {
                        markerColor = DrawUtil.PaleColorFrom(markerColor);
                    }
                    DrawGridRectangular(viewMap, graphics, markerColor);
                }
            }
        }

        public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
        {
            // Uses the selection color unless DrawAlwaysNormal is set, in which case it uses the
            // plain marker color; no highlight or pale handling applies here.
            if (Visible || DrawSelectedOnly)
            {
                if (DrawAlwaysNormal == false)
                {
                    DrawGridRectangular(viewMap, graphics, Application.Settings.Selection.SelectionColor);
                }
                else
                {
                    Color markerColor = markerProperties.MarkerColor;
                    DrawGridRectangular(viewMap, graphics, markerColor);
                }
            }
        }

        public override bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint, double distance)
        {
            // A missing view map or point is treated as a miss, not an error.
            if ((viewMap == null) || (point == null))
                return false;

            Vector2 viewPortViewManMin;
            Vector2 viewPortViewManMax;
            viewMap.ViewPortViewManC(out viewPortViewManMin, out viewPortViewManMax);

            double dx = Math.Abs(viewPortViewManMax.x - viewPortViewManMin.x);
            double dy = Math.Abs(viewPortViewManMax.y - viewPortViewManMin.y);
            // The viewport's pixel size comes from the view's client area, so viewMap.View must be
            // a Windows Forms Form; any other view makes the cast throw.
            Rectangle viewPortRect = ((System.Windows.Forms.Form)viewMap.View).ClientRectangle;
            int gbDxP = Util.RoundToInt(viewPortRect.Width/(dx/stepX));
            int gbDyP = Util.RoundToInt(viewPortRect.Height/(dy/stepY));

            // Too dense on screen means no snapping, using the same cutoff as drawing.
            if (Math.Abs(gbDxP) < minPixelDistance || Math.Abs(gbDyP) < minPixelDistance)
                return false;

            double x;
            double y;

            // Half steps decide which end of a cell is nearer. At exactly half a step, all four
            // searches pick the line farther from origin.
            double stepx = stepX/2;
            double stepy = stepY/2;
            bool hitFlag = false;
            double snapPointX = 0.0;
            double snapPointY = 0.0;

            // Walks left from origin to find the column interval (x - stepX, x] that holds
            // point.x, then rounds to its nearer end. For example, with origin 0, stepX 10 and
            // point.x -13: at x = -10 the interval is (-20, -10], and -13 > -15, so the snap x is
            // -10. Rows are then searched below origin, then above, in the same way; a hit ends
            // the search.
            for (x = origin.x; x >= viewPortViewManMin.x; x -= stepX)
            {
                if (point.x <= x && point.x > x - stepX)
                {
                    snapPointX = point.x > x - stepx ? x : x - stepX;

                    for (y = origin.y; y >= viewPortViewManMin.y; y -= stepY)
                    {
                        if ((point.y <= y) && (point.y > y - stepY))
                        {
                            snapPointY = (point.y > y - stepy) ? y : y - stepY;
                            hitFlag = true;
                            break;
                        }
                    }
                    if (hitFlag == true)
                        break;

                    // Above origin the interval is [y, y + stepY), mirroring the downward search.
                    for (y = origin.y; y <= viewPortViewManMax.y; y += stepY)
                    {
                        if ((point.y >= y) && (point.y < y + stepY))
                        {
                            snapPointY = (point.y < y + stepy) ? y : y + stepY;
                            hitFlag = true;
                            break;
                        }
                    }
                    if (hitFlag == true)
                        break;
                }
            }

            // Runs even after a hit on the left, but it can only match a point.x at or right of
            // origin; at exactly origin.x it yields the same snap.
            for (x = origin.x; x <= viewPortViewManMax.x; x += stepX)
            {
                if (point.x >= x && point.x < x + stepX)
                {
                    snapPointX = (point.x < x + stepx) ? x : x + stepX;

                    for (y = origin.y; y >= viewPortViewManMin.y; y -= stepY)
                    {
                        if ((point.y <= y) && (point.y > y - stepY))
                        {
                            snapPointY = (point.y > y - stepy) ? y : y - stepY;
                            hitFlag = true;
                            break;
                        }
                    }
                    if (hitFlag == true)
                        break;

                    for (y = origin.y; y <= viewPortViewManMax.y; y += stepY)
                    {
                        if ((point.y >= y) && (point.y < y + stepY))
                        {
                            snapPointY = (point.y < y + stepy) ? y : y + stepY;
                            hitFlag = true;
                            break;
                        }
                    }
                    if (hitFlag == true)
                        break;
                }
            }

            // A lattice point is found only when point lies within the viewport range, and it
            // counts only if it is no farther than distance, inclusive.
            if (hitFlag)
            {
                Vector2 cpDxyz = new Vector2(snapPointX, snapPointY);
                if (distance >= point.GetDistanceTo(cpDxyz))
                {
                    // snapPoint is filled in place, so callers pass an existing Vector2; a null
                    // one only skips the copy, and the hit is still reported.
                    if (snapPoint != null)
                        snapPoint.CopyValuesFrom(cpDxyz);
                    return true;
                }
                return false;
            }
            return false;
        }

        public override bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine, Vector2 snapPoint, 
            double distance)
        {
            return false;
        }

        public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point, ref double distance)
        {
            Vector2 snapPoint = new Vector2();
            double snapDistance = distance;
            // The incoming distance serves as the tolerance; on a hit it is replaced by the actual
            // distance to the lattice point.
            if (SnapToPoint(viewMap, point, snapPoint, snapDistance))
            {
                distance = point.GetDistanceTo(snapPoint);
                return true;
            }
            return false;
        }

        public override bool SelectByRect(ViewMap2D viewMap, BBox2 rect, ref double distance)
        {
            return false;
        }

        public override object Clone()
        {
            return new V2DGridRectangular(this);
        }

        /// <exclude />
        public override void Transform(Matrix4 matrix)
        {
        }

        /// <exclude />
        [SecurityPermission(SecurityAction.LinkDemand, Flags = SecurityPermissionFlag.SerializationFormatter)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(KeyManager.Key(51), origin);
            info.AddValue(KeyManager.Key(60), stepX);
            info.AddValue(KeyManager.Key(61), stepY);
            info.AddValue(KeyManager.Key(62), markerProperties);
        }

        //	*****
        //	*	DATA MEMBERS
		protected const int minPixelDistance = 6;
        /// <summary>
        /// The lattice anchor: every drawn and snapped point lies a whole number of steps from it.
        /// </summary>
        protected Vector2 origin = null;
        /// <summary>
        /// Spacing in view coordinates; together with stepY it is also turned into pixel spacing
        /// for the minPixelDistance test.
        /// </summary>
        protected double stepX = 0.0;
        protected double stepY = 0.0;
        protected MarkerProperties markerProperties;
    }
}
