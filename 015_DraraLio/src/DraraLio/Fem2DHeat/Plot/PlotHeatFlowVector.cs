using System;
using System.Runtime.Serialization;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DraraLio.Fem2DHeat.Plot
{
    /// <summary>
    /// Plot a heat flow vector.
    /// </summary>
    [Serializable()]
    public class PlotHeatFlowVector : PlotElementBase, ISerializable
    {
        #region Constructors
        /// <summary>
        /// Creates a heatflow plot element
        /// </summary>
        /// <param name="pos">Position of line.</param>
        /// <param name="vector">Heat flow vector.</param>
        public PlotHeatFlowVector(HeatNode pos, HeatNode vector) : base(2)
        {            
            // Slot 0 holds the position and slot 1 the flow vector; the Pos and Vector properties
            // depend on this order.
            nodes[0] = pos;
            nodes[1] = vector;
        }

        /// <summary>
        /// Serialization constructor.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected PlotHeatFlowVector(SerializationInfo info, StreamingContext context)
            :
            base(info, context)
        {
        }
        #endregion
        
        /// <summary>
        /// Factor to convert radians to degrees, because Matrix.Rotate takes degrees.
        /// </summary>
        private static float rad2deg = (float)(180 / Math.PI);

        /// <summary>
        /// Serialization
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Defines an arrow. (starting at Pos = (0,0))<br></br>
        ///
        /// Used to draw the flow vector, which gives the direction of the
        /// gradient x &amp; y.
        /// </summary>
        /// <param name="length">The length of the arrow.</param>
        /// <returns></returns>
        private PointF[] CreateArrow(float length)
        {

            // points for arrow bottom
            
            float arrowBottom = 0.8f*length;
            // The head is 3% of the length high and 2.4 times that wide on each side. For length
            // 100 the head starts at 30 (the shaft runs from -50 to 30), the tip is at 50, and the
            // half-width is 1.5 + 7.2.
            float arrowHeight = 0.03f*length;
            float arrowWidth = arrowHeight*2.4f;

            // Half-width of the shaft: 1.5% of the length.
            float toleranceWidthAtLine = 0.5f*arrowHeight;

            float halfLength = length /2.0f;

            // Seven corners drawn as one closed polygon: shaft bottom, head, tip, then back along
            // the shaft top.
            PointF[] ptsArrow = new PointF[7];

            // The arrow is centered on the origin along the x axis, so it rotates about its
            // midpoint and Pos becomes its center.
            ptsArrow[0] = new PointF(-halfLength,-toleranceWidthAtLine);
            ptsArrow[1] = new PointF(-halfLength + arrowBottom, -toleranceWidthAtLine);
            ptsArrow[2] = new PointF(-halfLength + arrowBottom,-toleranceWidthAtLine - arrowWidth);
            ptsArrow[3] = new PointF(-halfLength + length,0);
            ptsArrow[4] = new PointF(-halfLength + arrowBottom, toleranceWidthAtLine + arrowWidth);
            ptsArrow[5] = new PointF(-halfLength + arrowBottom, toleranceWidthAtLine);
            ptsArrow[6] = new PointF(-halfLength , toleranceWidthAtLine);
            return ptsArrow;
        }



        /// <summary>
        /// Draw drawing element
        /// </summary>
        /// <param name="pm">The plot manager.</param>
        /// <param name="scale">Scale factor.</param>
        public override void DrawHeatFlow(PlotManager pm, float scale)
        {
            // Don't draw arrow of length zero
            if (Math.Abs(Vector.temperature) < 1e-4f)
                return;
            // get the length of the arrow
           PointF[] Points = CreateArrow(Vector.temperature);

            // Transform the line -> rotate and move it
            float phi = (float)Math.Atan2(Vector.Y , Vector.X ) * rad2deg;
            
            // The arrow is rotated first and then moved; in the other order it would turn around
            // the world origin.
            Matrix m3 = new Matrix();
            m3.Rotate(phi , MatrixOrder.Append);
                    m3.Translate(Pos.coords[0], Pos.coords[1], MatrixOrder.Append);
                m3.TransformPoints(Points);
            m3.Dispose();
            
            // Transform the heatflow arrow into device coordinates
            Point[] deviceCoords = new Point[Points.Length];
            for (int a = 0; a < Points.Length; a++)
            {
                // Points are mapped one at a time from world to device coordinates after the
                // transform.
                deviceCoords[a] = pm.WCtoDC(Points[a].X, Points[a].Y);
            }
          
            // Draw the arrow
            
            pm.G.DrawPolygon(Pens.Black, deviceCoords);
            pm.G.FillPolygon(Brushes.Black, deviceCoords);
            
            

        }


        #region Properties
        /// <summary>
        /// Position of line.
        /// </summary>
        public HeatNode Pos
        {
            get { return nodes[0]; }
            set { nodes[0] = value; }
        }

        /// <summary>
        /// Heat flow vector.
        /// </summary>
        public HeatNode Vector
        {
            get { return nodes[1]; }
            set { nodes[1] = value; }
        }
        #endregion

    }
}
