/*
 * Represents an image as a polygon whose first contour gives the image corners. Calculate turns
 * the first edge of that contour into a texture rotation angle, and each constructor except the
 * copy constructor calls it. Draw fills the polygon with the fill brush. For a texture brush, Draw
 * first stretches the image over the first two edges, rotates it and anchors it at the first
 * corner, and then outlines every contour. CreateBaseObject turns the first four corners into
 * world coordinates to build a BaseImage.
 */
using System;
using System.Runtime.Serialization;
using System.Drawing;
using System.Drawing.Drawing2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Graphics2D;

namespace Brivelin.CyCore.V2D
{
    [Serializable()]
    public class V2DImage : V2DPolygon
    {
        /// <summary>
        /// Texture rotation in degrees, derived from the edge from point 0 to point 1 of the first
        /// contour.
        /// </summary>
        private float angle;

        public V2DImage(Poly2 poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(poly, fillProperties, lineProperties, behaviorFlags) {
            // Calculate reads points 0 and 1 of contour 0, so the polygon must already hold them
            // when the constructor runs.
            Calculate();
        }

        public V2DImage(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(poly, fillProperties, lineProperties, behaviorFlags) {
            Calculate();
        }

        public V2DImage(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags, int priority)
            : base(poly, fillProperties, lineProperties, behaviorFlags, priority) {
            Calculate();
        }



        /// <summary>
        /// Copy constructor does not call Calculate; it takes the angle from the source.
        /// </summary>
        public V2DImage(V2DImage source)
            : base(source) {
            this.angle = source.angle;
        }







        protected V2DImage(SerializationInfo info, StreamingContext context)
            : base(info, context) {
            // The angle is recomputed from the deserialized polygon.
            Calculate();
        }
        #region V2DObject member
        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D) {
            if (viewMan2D == null) {
                throw new BaseArgumentNullException(StringKeys.ARGUMENTNULLVIEWMAN2D);
            }

            if (viewMan2D.ViewManDoc == null) {
                throw new BaseNullReferenceException(StringKeys.ERRORMSGNULLREFERENCEVIEWMANDOC);
            }
            // Null is returned instead of throwing when there is no usable first contour or it has
            // fewer than four points; any points after the fourth are ignored.
            if (poly == null || poly.Contours == null || poly.Contours[0] == null) return null;
            Vector2List points = poly.Contours[0].Points;
            if (points == null || points.Count < 4) return null;

            Image2DProperties props = new Image2DProperties(typeof(BaseImage), 0, Filled2DType.Poly);
            // New copies are made so the BaseImage does not share fill and line settings with this
            // object.
            props.FillProps = new FillProperties(this.fillProperties);
            props.LineProps = new LineProperties(this.lineProperties);

            // Each 2D corner is lifted to a Vector3 and converted from view-manager to world
            // coordinates, in the order points 0 to 3.
            return new BaseImage(viewMan2D.ViewManDoc, true,
                viewMan2D.ViewManCtoWC(new Vector3(points[0])),
                viewMan2D.ViewManCtoWC(new Vector3(points[1])),
                viewMan2D.ViewManCtoWC(new Vector3(points[2])),
                viewMan2D.ViewManCtoWC(new Vector3(points[3])),
                props);
        }

        public override object Clone() {
            return new V2DImage(this);
        }

        protected override void Draw(ViewMap2D viewMap, Graphics graphics) {
            try {
                Brush brush = fillProperties.CreateBrush();
                // When there is no fill brush, the fill is skipped but the outline below is still
                // drawn.
                if (brush != null) {
                    using (brush)
                    using (GraphicsPath gp = new GraphicsPath()) {

                        Poly2 contour = poly.Contours[0];
                        System.Drawing.Point[] points = null;
                        if (contour.PointCount > 2) {
                            points = new System.Drawing.Point[contour.PointCount];
                            for (int i = 0; i < contour.PointCount; i++) {
                                points[i] = viewMap.ViewManCtoDC(contour.Points[i]);
                            }
                            gp.AddPolygon(points);
                        }
                        TextureBrush textureBrush = brush as TextureBrush;
                        if (textureBrush != null) {
                            // Edge lengths are measured in device pixels after conversion, so the
                            // texture fits the polygon as it appears on screen.
                            LinePix l1 = new LinePix(points[0], points[1]);
                            LinePix l2 = new LinePix(points[1], points[2]);
                            int pixelHL1 = l1.Length;
                            int pixelHL2 = l2.Length;
                            Matrix mat = new Matrix();
                            // Example: edge 0-1 is 200 px long and the image is 100 px high, so sy
                            // = 2. Max(1, ...) keeps a collapsed edge from giving a zero scale.
                            float sy = ((float)Util.Max(1, pixelHL1) / (float)textureBrush.Image.Height);
                            float sx = ((float)Util.Max(1, pixelHL2) / (float)textureBrush.Image.Width);
                            // With Append order, the transform scales first, then rotates about
                            // the origin, then moves the origin to corner 0. Changing the order
                            // would move the anchor.
                            mat.Scale(sx, sy, MatrixOrder.Append);
                            mat.Rotate((float)(angle), MatrixOrder.Append);
                            mat.Translate(points[0].X, (float)points[0].Y, MatrixOrder.Append);
                            textureBrush.Transform = mat;
                            mat.Dispose();
                            V2DPolygon.ScaleTextureToPrinterPage(graphics, textureBrush);
                        }
                        
                        // Filling happens only after the brush transform is set, so the
                        // transformed texture is used.
                        graphics.FillPath(brush, gp);
                    }
                }

                Pen pen = null;
                // For this style, the pen is scaled against a horizontal helper line whose length
                // is the polygon's bounding-box width.
                if (lineProperties.LineStyle == LineStyle.DIN_128_21) {
                    double totalL = this.poly.GetBBox().Width;
                    V2DObject obj = new V2DLine(new Line2(0, 0, totalL, 0), lineProperties, V2DObjectBehaviorFlags.None);
                    pen = viewMap.CreateScaledPen(lineProperties, graphics, obj);
                }
                else {
                    pen = viewMap.CreateScaledPen(lineProperties, graphics);
                }
                if (pen != null) {
                    using (pen) {
                        // Unlike the fill, which uses only the first contour, the outline covers
                        // every contour.
                        foreach (Poly2 contour in poly.Contours) {
                            System.Drawing.Point[] points = new System.Drawing.Point[contour.PointCount];
                            for (int i = 0; i < contour.PointCount; i++) {
                                points[i] = viewMap.ViewManCtoDC(contour.Points[i]);
                            }
                            graphics.DrawPolygon(pen, points);
                        }
                    }
                }
            }
            catch (Exception exc) {
                // Any failure is logged with its stack trace and swallowed, so a partly drawn
                // image gives no error to the caller.
                Logging.Log(this, exc.StackTrace, LoggingType.ExceptionCaught);
            }
        }
        #endregion
        #region private method
        private void Calculate() {
            Vector2 result = poly.Contours[0].Points[1] - poly.Contours[0].Points[0];
            // Adds a quarter turn to the first edge's direction, converts it to degrees and
            // negates it. Example: an edge whose Angle is 0 gives -(0 + 90) = -90 degrees.
            angle = -(float)Util.RadiansToDegrees(result.Angle + Math.PI / 2);

        }
        #endregion
    }
}
