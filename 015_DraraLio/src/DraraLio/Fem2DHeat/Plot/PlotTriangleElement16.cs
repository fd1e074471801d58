/*
 * Draws one temperature-plot triangle refined into 15 nodes: three corners, plus twelve more built
 * with CreateMiddel from node pairs, so that each edge carries five nodes. FillHeatColor maps
 * every node to device points and colours each node from its temperature using the parent list's
 * minT and scaleT. It then gradient-fills 16 small triangles. Other members draw a heat-flow line
 * and text at the centroid and draw a border that may be shrunk toward the centroid. They also
 * find a temperature at a point by ray intersection and serialize matNum and normalTempVector.
 */
using System;
using System.Runtime.Serialization;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

namespace DraraLio.Fem2DHeat.Plot
{
    [Serializable]   
    public class PlotTriangleElement16: PlotElementBase, ISerializable
    {
        /// <summary>
        /// The corners go to slots 0 to 2, and normalTempVector starts null until the public
        /// constructor sets it.
        /// </summary>
        private PlotTriangleElement16(HeatNode corner1, HeatNode corner2, HeatNode corner3) : base(15)
        {
            nodes[0] = corner1; nodes[1] = corner2; nodes[2] = corner3;

            // The edge nodes come first: 4 from corners 0-1, 12 from 1-2 and 10 from 2-0. Every
            // later slot is built from these, so this order must stay. The edges then read
            // 0,3,4,5,1 and 1,9,12,14,2 and 2,13,10,6,0, with 7, 8 and 11 inside.
            nodes[4] = corner1.CreateMiddel(corner2);
            nodes[12] = corner2.CreateMiddel(corner3);
            nodes[10] = corner3.CreateMiddel(corner1);

            nodes[3] = nodes[0].CreateMiddel(nodes[4]);
            nodes[5] = nodes[4].CreateMiddel(nodes[1]);

            nodes[11] = nodes[10].CreateMiddel(nodes[12]);
            nodes[6] = nodes[0].CreateMiddel(nodes[10]);
            nodes[7] = nodes[3].CreateMiddel(nodes[11]);
            nodes[8] = nodes[4].CreateMiddel(nodes[12]);
            nodes[9] = nodes[1].CreateMiddel(nodes[12]);

            nodes[13] = nodes[2].CreateMiddel(nodes[10]);
            nodes[14] = nodes[2].CreateMiddel(nodes[12]);

            normalTempVector = null;
        }
        /// <summary>
        /// nT is the vector that DrawHeatFlow draws, and matNum is the material number; the private
        /// constructor runs first and builds the 15 nodes.
        /// </summary>
        public PlotTriangleElement16(HeatNode n0, HeatNode n1, HeatNode n2, HeatNode nT, int matNum) : this(n0, n1, n2)
        {            
            this.matNum = matNum;
            normalTempVector = nT;
        }
        /// <summary>
        /// This stays -1 until a constructor or deserialization sets it.
        /// </summary>
        public int matNum = -1;
        /// <summary>
        /// Its coords give the flow direction and its temperature the length factor; when it is
        /// null, no heat-flow line is drawn.
        /// </summary>
        public HeatNode normalTempVector;
        /// <summary>
        /// Holds the per-node colours, rebuilt by prepareColorArray on each fill and not
        /// serialized; InterPol reads it, so it must be filled first.
        /// </summary>
        private Color[] allColors;

        /// <summary>
        /// The keys must match those written by GetObjectData; allColors stays null until the next
        /// fill.
        /// </summary>
        protected PlotTriangleElement16(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            normalTempVector = (HeatNode)info.GetValue("normalTempVector", typeof(HeatNode));
            matNum = (int)info.GetValue("matNum", typeof(int));
        }
        /// <summary>
        /// Writes the two fields under the keys that the protected constructor reads back.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("normalTempVector", normalTempVector);
            info.AddValue("matNum", matNum);
        }
        /// <summary>
        /// Draws a line centred on the triangle's world-space centroid, from the centroid minus
        /// half the scaled vector to the centroid plus it, so the line is |coords| × temperature ×
        /// scale long. Example: coords (1,0), temperature 4 and scale 0.5 give dvxX 1 and a line
        /// two world units long.
        /// </summary>
        public override void DrawHeatFlow(PlotManager pm, float scale)
        {
            if (normalTempVector == null) return;
            float dvxX = normalTempVector.coords[0] * 0.5f * normalTempVector.temperature * scale;
            float dvxY = normalTempVector.coords[1] * 0.5f * normalTempVector.temperature * scale;
            // Skips the line when its half-length is under 0.001, which is a squared length under
            // 1e-6.
            if (dvxX * dvxX + dvxY * dvxY < 0.000001f) return;

            PointF[] pts = new PointF[3];
            for (int i = 0; i < 3; i++)
            {
                pts[i].X = nodes[i].coords[0];
                pts[i].Y = nodes[i].coords[1];
            }
            float area, centx, centy;
            area = centx = centy = 0;
            // Finds the centroid from shoelace sums: tmp is each edge's cross term, and area ends
            // up as twice the signed area, so dividing by 3 × area equals dividing by six times
            // the area, and the sign cancels for either winding. Example: corners
            // (0,0),(3,0),(0,3) give area 9 and a centroid of (27/27, 27/27) = (1,1).
            for (int i = 0; i < 3; i++)
            {
                int j = (i + 1) % 3;

                float tmp = (pts[i].X * pts[j].Y - pts[j].X * pts[i].Y);
                centx += (pts[i].X + pts[j].X) * tmp;
                centy += (pts[i].Y + pts[j].Y) * tmp;

                area += tmp;
            }
            centx /= 3 * area;
            centy /= 3 * area;
            Point[] ppts = new Point[2];
            ppts[0] = pm.WCtoDC(centx - dvxX, centy - dvxY);
            ppts[1] = pm.WCtoDC(centx + dvxX, centy + dvxY);
            pm.G.DrawLine(Pens.Blue, ppts[0], ppts[1]);
        }

        /// <summary>
        /// Uses the same centroid formula on device points, so the products are integer arithmetic
        /// before they go into floats; the anchor then moves 5 device units toward smaller y and is
        /// truncated to int.
        /// </summary>
        public override void DrawText(string s, PlotManager pm)
        {            
            Point[] pts = new Point[3];
            for (int i = 0; i < 3; i++)
            {
                pts[i] = pm.WCtoDC(nodes[i].coords[0], nodes[i].coords[1]);
            }
            float area, centx, centy;
            area = centx = centy = 0;
            for (int i = 0; i < 3; i++)
            {
                int j = (i + 1) % 3;

                float tmp = (pts[i].X * pts[j].Y - pts[j].X * pts[i].Y);
                centx += (pts[i].X + pts[j].X) * tmp;
                centy += (pts[i].Y + pts[j].Y) * tmp;

                area += tmp;
            }
            centx /= 3 * area;
            centy /= 3 * area;
            centy -= 5;
            Point p = new Point((int)centx, (int)centy);           
            // The font is disposed right after this single DrawString call.
            using (Font font = new Font("Microsoft Sans Serif", 10.0f))
            pm.G.DrawString(s, 
                            font,  
                            Brushes.Black,
                            p);

        }

        /// <summary>
        /// With elementScalFactor below 0.99999, the device-space triangle is shrunk about its
        /// centroid by that factor; otherwise it is drawn at full size.
        /// </summary>
        public override void DrawBorder(PlotManager pm, Pen pen)
        {            
            float kf = pm.elementScalFactor;
            if(kf < 0.99999f) { 
            Point[] pts = new Point[3];
            for (int i = 0; i < 3; i++)
            {
                pts[i] = pm.WCtoDC(nodes[i].coords[0], nodes[i].coords[1]);
            }
            float area, centx, centy;
            area = centx = centy = 0;
            for (int i = 0; i < 3; i++)
            {
                int j = (i + 1) % 3;

                float tmp = (pts[i].X * pts[j].Y - pts[j].X * pts[i].Y);
                centx += (pts[i].X + pts[j].X) * tmp;
                centy += (pts[i].Y + pts[j].Y) * tmp;

                area += tmp;
            }
            centx /= 3 * area;
            centy /= 3 * area;

            // The transforms are appended in order: move the centroid to the origin, scale, then
            // move back. Example: kf 0.9 puts a vertex that was 10 units from the centroid 9 units
            // from it.
            Matrix scale = new Matrix();
            scale.Translate(-centx, -centy, MatrixOrder.Append);
            scale.Scale(kf, kf, MatrixOrder.Append);
            scale.Translate(centx, centy, MatrixOrder.Append);
            scale.TransformPoints(pts);
            scale.Dispose();
            pm.G.DrawPolygon(pen, pts);
            } else {
                Point[] pts = new Point[3];
                for (int i = 0; i < 3; i++)
                {
                    pts[i] = pm.WCtoDC(nodes[i].coords[0], nodes[i].coords[1]);
                }
                pm.G.DrawPolygon(pen, pts);
            }           
        }
        
       /// <summary>
       /// Maps each node temperature to a colour. The index t = (temperature - minT) × scaleT is
       /// truncated to int and picks the R, G and B fractions from PlotManager.GetColor; each is
       /// multiplied by 255, with alpha TransparenceFactor. Example: temperature 25, minT 20 and
       /// scaleT 10 give index 50.
       /// </summary>
       void prepareColorArray(PlotManager pm, PlotElementList plist)
        {
            // сформировать массив цветов элемента по всем его узлам
            allColors = new Color[15];
            float scaleT = plist.scaleT;
            float fR = 0, fG = 0, fB = 0;
            for (int i = 0; i < 15; i++)
            {
                float t = ((nodes[i].temperature - plist.minT) * plist.scaleT);

                fR = PlotManager.GetColor(PlotManager.eColor.R, (int)t);
                fG = PlotManager.GetColor(PlotManager.eColor.G, (int)t);
                fB = PlotManager.GetColor(PlotManager.eColor.B, (int)t);

                int R = (int)(255 * fR);
                int G = (int)(255 * fG);
                int B = (int)(255 * fB);
                Color color = Color.FromArgb(pm.TransparenceFactor, R, G, B);
                allColors[i] = color;
            }
        }

        /// <summary>
        /// Delegates the cut at temperature tempHight to the shared helper in PlotTriangleElement,
        /// passing this element.
        /// </summary>
        public override bool CutInTempHight(float tempHight, ref HeatNode node1, ref HeatNode node2)
        {
            return PlotTriangleElement.FemTriangleElementCutInTempHight(this, tempHight, ref node1, ref node2);
        }

        /// <summary>
        /// Fills one small triangle from three node slots. R is twice its device-space area, taken
        /// from trapezoid sums; below 2, which is under one square unit, the triangle is painted
        /// with the first node's colour. Example: (0,0),(1,0),(0,1) give R 1 and a solid fill.
        /// </summary>
        void InterPol(PlotManager pm, Point[] ptsall, int index1, int index2, int index3)
        {
            int R, i;
            Point[] pts = new Point[3];

            pts[0] = ptsall[index1];
            pts[1] = ptsall[index2];
            pts[2] = ptsall[index3];
            R = (pts[2].X - pts[0].X) * (pts[2].Y + pts[0].Y);
            for (i = 0; i < 2; i++)
            {
                R += (pts[i].X - pts[i + 1].X) * (pts[i].Y + pts[i + 1].Y);
            }
            if (R < 0) R = -R;
            // если это элемент очень маленький для закраски то закрасить его одним цветом
            if (R < 2)
            {
                using (SolidBrush sBrush = new SolidBrush(Color.FromArgb(pm.TransparenceFactor, allColors[index1])))
                pm.G.FillPolygon(sBrush, pts);
                return;
            }
            // Otherwise a path gradient blends the three vertex colours, with its centre on the
            // third vertex and given that vertex's colour.
            Color[] cs = new Color[3];
            cs[0] = allColors[index1];
            cs[1] = allColors[index2];
            cs[2] = allColors[index3];
            using (GraphicsPath path = new GraphicsPath())
            {
                path.AddPolygon(pts);
                using (PathGradientBrush pbr = new PathGradientBrush(path)) {
                  pbr.SurroundColors = cs;
                  pbr.CenterPoint   = pts[2];
                  pbr.CenterColor   = cs[2];
                  pm.G.FillPolygon(pbr, pts);
                }
            }
        }

        /// <summary>
        /// Device points and colours for all 15 nodes are built before any InterPol call reads
        /// allColors. The 16 calls cover the band between rows 0,3,4,5,1 and 6,7,8,9 with seven
        /// triangles, the next band with five, then three, then the tip 13,14,2.
        /// </summary>
        static void FillHeatColorForTriangle16(PlotManager pm, PlotTriangleElement16 ele, PlotElementList parentList)
        {
            Point[] ptsDstall = new Point[15];
            for (int i = 0; i < 15; i++)
            {
                ptsDstall[i] = pm.WCtoDC(ele.nodes[i].coords[0], ele.nodes[i].coords[1]);
            }

            // сформировать массив цветов по всем узлам элемента
            ele.prepareColorArray(pm, parentList);

            ele.InterPol(pm, ptsDstall, 0, 3, 6);
            ele.InterPol(pm, ptsDstall, 3, 4, 7);
            ele.InterPol(pm, ptsDstall, 4, 5, 8);
            ele.InterPol(pm, ptsDstall, 5, 1, 9);
            ele.InterPol(pm, ptsDstall, 6, 3, 7);
            ele.InterPol(pm, ptsDstall, 7, 4, 8);
            ele.InterPol(pm, ptsDstall, 8, 5, 9);
            ele.InterPol(pm, ptsDstall, 6, 7, 10);
            ele.InterPol(pm, ptsDstall, 7, 8, 11);
            ele.InterPol(pm, ptsDstall, 8, 9, 12);
            ele.InterPol(pm, ptsDstall, 10, 7, 11);
            ele.InterPol(pm, ptsDstall, 11, 8, 12);
            ele.InterPol(pm, ptsDstall, 10, 11, 13);
            ele.InterPol(pm, ptsDstall, 11, 12, 14);
            ele.InterPol(pm, ptsDstall, 13, 11, 14);
            ele.InterPol(pm, ptsDstall, 13, 14, 2);
        }

        /// <summary>
        /// This is a Shell sort with count 3, so the gap is only 1 and it becomes an insertion sort
        /// of the three corners by ascending temperature. Slots 3 to 14 are not moved, and v1 to v3
        /// follow the new order.
        /// </summary>
        public void SortNodesAfterTemperature()
        {
            int count = 3;
              for (int h = count / 2; h > 0; h /= 2)
                for (int i = h; i < count; i++)
                  for (int j = i - h; j >= 0 && nodes[j].temperature > nodes[j + h].temperature; j -= h)
                  {
                      int k = j + h;
                      HeatNode t = nodes[j];
                      nodes[j] = nodes[k];
                      nodes[k] = t;
                  }
        }



        /// <summary>
        /// flag is not used; the parent list supplies minT and scaleT for the colours.
        /// </summary>
        public override void FillHeatColor(PlotManager pm, int flag)
        {
            FillHeatColorForTriangle16(pm, this,parent);
        }


        /// <summary>
        /// v1, v2 and v3 are whatever corners currently sit in slots 0 to 2.
        /// </summary>
        public HeatNode v1
        {
            get { return nodes[0]; }
        }

        public HeatNode v2
        {
            get { return nodes[1]; }
        }
        public HeatNode v3
        {
            get { return nodes[2]; }
        }

        /// <summary>
        /// Follows the Möller–Trumbore ray-triangle test, with O = (0,0,1) used as the ray
        /// direction and D = (x,y,0) as the ray origin. On a hit, the ray parameter t is returned
        /// as temperature; u and v are the barycentric weights, tested against det before any
        /// scaling.
        /// </summary>
        public override bool Intersection(
            float x, float y,out float temperature            
            )
        {
            temperature = 0.0f;

            float t = 0;
            float u = 0;
            float v = 0;

            HeatNode O = new HeatNode(0, 0, 1);
            HeatNode D = new HeatNode(x, y, 0);


            HeatNode E1 = HeatNode.Subtract(v2, v1);
            HeatNode E2 = HeatNode.Subtract(v3, v1);

            HeatNode P = HeatNode.Cross(O, E2);
            float det = HeatNode.Dot(E1, P);
            HeatNode T;
            // A negative det is made positive by reversing T, which flips the signs of u, v and t
            // alike, so the range tests below can assume det > 0.
            if (det > 0) T = HeatNode.Subtract(D, v1);
            else
            {
                T = HeatNode.Subtract(v1, D);
                det = -det;               
            }
            float eps= 0.000001f;
            // A det near zero means the triangle is parallel to the ray direction, so no hit is
            // reported.
            if (det < eps) return false;

            u = HeatNode.Dot(P, T);
       
            // u outside 0..det, or later v below 0 or u + v above det, puts the point outside the
            // triangle.
            if ((u < 0) || (u > det)) return false;

            HeatNode Q = HeatNode.Cross(T, E1);
            v = HeatNode.Dot(O, Q);

       
            if ((v < 0) || ((u + v) > det)) return false;

            t = HeatNode.Dot(E2, Q);

            float fInvDet = 1f / det;
            t *= fInvDet;
            u *= fInvDet;
            v *= fInvDet;

            // t has been divided by det; u and v are scaled too but are not returned.
            temperature = t;
            return true;
        }
        
    }


}
