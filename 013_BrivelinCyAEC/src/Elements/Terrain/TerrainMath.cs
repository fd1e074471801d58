/*
 * Static geometry helpers for terrain work that share no state beyond the Tolerance constant.
 * ExtrudePathToPolygon offsets each vertex of an XY polyline to both sides and joins the two side
 * lists into one closed band. LagrangeInterpolate evaluates the polynomial through given control
 * points. DelauneyTriangulate inserts points one at a time into a large enclosing triangle, using
 * InCircle to find the triangles each point invalidates. CatmullRoomInterpolate evaluates one
 * cubic Hermite segment between its two middle points.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.Terrain
{
    /// <summary>
    /// Zusaetzliche Mathematische Funktionen zum Umgang mit dem Terrain
    /// </summary>
    [Serializable]
    public sealed class TerrainMath
    {
        /// <summary>
        /// Absolute slack used in three places: to treat two y values as equal in InCircle, to
        /// count points lying on a circumcircle as inside it, and to retire triangles whose circle
        /// lies entirely left of the current point.
        /// </summary>
        private const double Tolerance= 1.0e-6;

        ///<summary>
        ///Standardkonstruktor
        ///</summary>
        public TerrainMath()
        {
        }

        /// <summary>
        /// Extrudiert einen Pfad zu einem Polygon mit Breite width
        /// </summary>
        /// <param name="path">Zu extrudierender Pfad (unter der Annahme Z=0)</param>
        /// <param name="width">Breite des Polygons</param>
        /// <returns>Polygon</returns>
        public static Poly3 ExtrudePathToPolygon(Poly3 path, double width)
        {
            // Halved so that each side lies width/2 from the path; for example, width 2 puts the
            // offsets 1 unit to the left and 1 unit to the right. The path needs at least two
            // points.
            width=width/2;
// linke und rechte Punkteliste des Polygons
            Poly3 plist1=new Poly3();
            Poly3 plist2=new Poly3();

// erste Normale berechnen
            Vector3 v1=path.Points[0]-path.Points[1];
            double norm=v1.Normalize();
            // Crossing the unit direction with +Z rotates it by 90° in the XY plane. For a path
            // running along +x, v1 is (-1,0,0), which turns into (0,1,0), so plist1 takes the left
            // side of travel.
            v1=v1.CrossProduct(Vector3.unitZ);
            v1=new Vector3(v1.x*width, v1.y*width, 0);
            
            plist1.Points.Add(path.Points[0]+v1);
            int k=plist2.Points.Add(path.Points[0]-v1);
            
            
// für jeden Eckpunkt die 
            for(int i=1; i<path.PointCount-1; i++)
            {
                // dir1 points into vertex i from the previous point, while v2 points into vertex i
                // from the next point. Vertices that lie on a zero-length segment are skipped.
                Vector3 dir1=path.Points[i]-path.Points[i-1];
                Vector3 v2=path.Points[i]-path.Points[i+1];

                // Punkte nicht identisch
                if(!(dir1.Normalize()<double.Epsilon))
                {
                    if(!(v2.Normalize()<double.Epsilon))
                    {
                        // This is (dir1+v2)/2, the bisector of the corner. On a straight run the
                        // two vectors cancel, so the normalisation fails and the vertex adds no
                        // offset points. Collinear interior vertices therefore vanish from the
                        // outline.
                        v1=new Vector3(dir1.x+(v2.x-dir1.x)/2, dir1.y+(v2.y-dir1.y)/2, 0);
                        if(!(v1.Normalize()<double.Epsilon))
                        {

                            Vector3 v3=dir1.CrossProduct(Vector3.unitZ);
                            
                            // Normal nach außen drehen
                            double ang=v1.GetAngleTo(v3);
                            
                            // Miter length, which keeps the offset point width away from both
                            // adjacent segments. Example with width w: a 90° corner gives a 45°
                            // angle, so div is w√2; a sharper turn gives a longer miter.
                            double div=Math.Abs(width/Math.Cos(ang));
                            v1.Scale(div, div, div);

                            // neue Punkte auf Polygon-Punkte aufaddieren
                            // bei negativer Z-Drehrichtung umdrehen

                            if(dir1.CrossProduct(v2).z<0)
                            {
                                v1.Invert();
                            }
                            // plist1 collects the left offsets and plist2 the right offsets, one
                            // pair per usable vertex.
                            k=plist1.Points.Add(path.Points[i]+v1);k=plist2.Points.Add(path.Points[i]-v1);

                        }
                    }
                }
            }
            
            // letzte Normale berechnen
            v1=path.Points[path.PointCount-2]-path.Points[path.PointCount-1];
            norm=v1.Normalize();
            // The end normal is built like the start normal, from the last segment, so both lists
            // stay on their own side.
            v1=v1.CrossProduct(Vector3.unitZ);
            v1=new Vector3(v1.x*width, v1.y*width, 0);
            
            k=plist1.Points.Add(path.Points[path.PointCount-1]+v1);
            k=plist2.Points.Add(path.Points[path.PointCount-1]-v1);
            
// rechte Punkteliste muss umgedreht werden
            plist2.Revert();
// beide zusammenbauen
            plist1.Points.AddRange(plist2.Points);
            plist1.Closed=true;
            // The left list forward and the right list reversed form a single ring. The ring is
            // reversed whenever it winds clockwise.
            if(plist1.Winding==Util.WindingRule.Clockwise)
            {
                plist1.Revert();
            }
            
            return(plist1);
        }



        /// <summary>
        /// Berechnet den Wert einer Funktion bei der Stelle x
        /// </summary>
        /// <param name="controlPoints">Array von Kontollpunkten</param>
        /// <param name="x">Stelle, an der die Funktion geschätzt werden soll</param>
        /// <returns>Rückgabewert der Funktion bei der Stelle x</returns>
        public static double LagrangeInterpolate(Vector2[] controlPoints, double x)
        {
            double ret=0;

            // Sums y_i·L_i(x), where L_i is the product over j≠i. Example with (0,0),(1,1),(2,4)
            // at x=3: L = 1, -3, 3, giving 9 (that is, x²). An empty array returns 0. Two points
            // with the same x divide by zero.
            for(int i=0; i<controlPoints.Length; i++)
            {
                double sum=1;

                for(int j=0; j<controlPoints.Length; j++)
                    if(j!=i)
                        sum*=(x-controlPoints[j].x)/(controlPoints[i].x-controlPoints[j].x);

                ret+=sum*controlPoints[i].y;
            }

            return ret;
        }
#region Triangulation
        /// <summary>
        /// Richtung Dreieck
        /// </summary>
        private struct IndexTriangle
        {
            /// <summary>
            /// Index
            /// </summary>
            public int P1;
            /// <summary>
            /// Index
            /// </summary>
            public int P2;
            /// <summary>
            /// Index
            /// </summary>
            public int P3;
        }

        /// <summary>
        /// Verbindung
        /// </summary>
        private struct IndexEdge
        {
            /// <summary>
            /// Index
            /// </summary>
            public int P1;
            /// <summary>
            /// Index
            /// </summary>
            public int P2;
        }

        /// <summary>
        /// Circumcircle of the three points from the perpendicular bisectors of edges 1-2 and 2-3;
        /// b and c are their slopes, d,f and e,g the edge midpoints. Returns false with centre and
        /// radius 0 when all three y agree within Tolerance. Example: (0,0),(2,0),(0,2) gives centre
        /// (1,1), radius √2.
        /// </summary>
        private static bool InCircle(double xp, double yp, double x1, double y1, double x2, double y2, double x3, double y3, out double xc, out double yc, out double radius)
        {
            xc=0;
            yc=0;
            radius=0;
            // All three points lie on one horizontal line, so no circle exists.
            if(Math.Abs(y1-y2)<Tolerance)
            {
                if(Math.Abs(y2-y3)<Tolerance)
                {
                    return false;
                }
            }
            double b,c,d,e,f,g;
            // The bisector of a horizontal edge 1-2 is vertical, so xc comes from its midpoint and
            // yc from the bisector of edge 2-3.
            if(Math.Abs(y2-y1)<Tolerance)
            {
                c=-(x3-x2)/(y3-y2);
                e=(x2+x3)/2;
                g=(y2+y3)/2;
                xc=(x2+x1)/2;
                yc=c*(xc-e)+g;
            }
            
            else if(Math.Abs(y3-y2)<Tolerance)
            {
                b=-(x2-x1)/(y2-y1);
                d=(x1+x2)/2;
                f=(y1+y2)/2;
                xc=(x3+x2)/2;
                yc=b*(xc-d)+f;
            }
            
            else
            {
                // Intersects the bisector lines y=b(x-d)+f and y=c(x-e)+g.
                b=-(x2-x1)/(y2-y1);
                c=-(x3-x2)/(y3-y2);
                d=(x1+x2)/2;
                e=(x2+x3)/2;
                f=(y1+y2)/2;
                g=(y2+y3)/2;
                xc=(b*d-c*e+g-f)/(b-c);
                yc=b*(xc-d)+f;
            }
            double m=x2-xc;
            double a=y2-yc;
            double q=m*m+a*a;
            radius=Math.Sqrt(q);
            double p=xp-xc;
            a=yp-yc;
            // Compares squared distances, with Tolerance added so that points on the circle count
            // as inside.
            return(p*p+a*a)<=q+Tolerance;
        }

        /// <summary>
        /// Berechnet eine Delaunay-Triangulation
        /// </summary>
        /// <param name="points">Liste der Dreieckspunkte</param>
        /// <returns>Triangulierte Dreiecksliste</returns>
        /// <exception cref="Brivelin.CyUtil.BaseArgumentNullException">Bei Angabe einer Null-Referenz</exception>
        /// <exception cref="Brivelin.CyUtil.BaseArgumentOutOfRangeException">Bei Angabe von zu wenig Punkten</exception>
        public static VertexTriangle3List DelauneyTriangulate(Vertex3List points)
        {
            if(points==null)
            {
                throw new BaseArgumentNullException("points");
            }
            if(points.Count<3)
            {
                // At least three points are needed to form a triangle.
                throw new BaseArgumentOutOfRangeException("points");
            }
            int l=points.Count;
            // The working copy keeps the caller's list untouched. The three vertices appended
            // after it, at indices l, l+1 and l+2, hold the enclosing triangle.
            Vertex3List arr=points.Copy();
            arr.Sort();
            int r;
            int h=arr.Add(new Vertex3());
            h=arr.Add(new Vertex3());
            h=arr.Add(new Vertex3());
            bool[] b=null;
            IndexEdge[] a=null;
            int e;
            int n=0;
            int f;
            // The initial capacity of the edge buffer, which grows by 100 whenever it is nearly
            // full.
            int i=200;
            // Triangle capacity is fixed at 4·l. Exceeding it below makes the method return null.
            f=4*l;
            b=new bool[f];
            IndexTriangle[] o=new IndexTriangle[f];
            a=new IndexEdge[i];
            double w, aw, by, hj, bx, cy, ak, il, bs, bd, ht;
            w=arr[0].Position.x;
            aw=arr[0].Position.y;
            by=w;
            hj=aw;
            for(r=1; r<l; r++)
            {
                if(arr[r].Position.x<w)
                {
                    w=arr[r].Position.x;
                }
                if(arr[r].Position.x>by)
                {
                    by=arr[r].Position.x;
                }
                if(arr[r].Position.y<aw)
                {
                    aw=arr[r].Position.y;
                }
                if(arr[r].Position.y>hj)
                {
                    hj=arr[r].Position.y;
                }
            }
            bx=by-w;
            cy=hj-aw;
            // ak is the larger side of the bounding box, and (il,bs) is its centre. For points in
            // the unit square, the enclosing vertices are (-19.5,-0.5), (0.5,20.5) and
            // (20.5,-0.5).
            ak=bx>cy?bx:cy;
            il=(by+w)/2;
            bs=(hj+aw)/2;
            arr[l].Position.x=il-20.0*ak;
            arr[l].Position.y=bs-ak;
            arr[l].Position.z=0;
            arr[l+1].Position.x=il;
            arr[l+1].Position.y=bs+20.0*ak;
            arr[l+1].Position.z=0;
            arr[l+2].Position.x=il+20.0*ak;
            arr[l+2].Position.y=bs-ak;
            arr[l+2].Position.z=0;
            o[0].P1=l;
            o[0].P2=l+1;
            o[0].P3=l+2;
            b[0]=false;
            // e counts the live triangles stored in o. b[f] marks a triangle as finished.
            e=1;
            for(r=0; r<l; r++)
            {
                w=arr[r].Position.x;
                aw=arr[r].Position.y;
                n=0;
                // Every unfinished triangle is tested against the new point r.
                for(f=0; f<e; f++)
                {
                    if(!b[f])
                    {
                        by=arr[o[f].P1].Position.x;
                        hj=arr[o[f].P1].Position.y;
                        bx=arr[o[f].P2].Position.x;
                        cy=arr[o[f].P2].Position.y;
                        ak=arr[o[f].P3].Position.x;
                        il=arr[o[f].P3].Position.y;

                        // bs, bd and ht receive the centre x, the centre y and the radius.
                        bool I=InCircle(w, aw, by, hj, bx, cy, ak, il, out bs, out bd, out ht);


                        // The circle ends left of the current x, so no later point can fall inside
                        // it. This relies on later points never having a smaller x.
                        if(bs+ht+Tolerance<w)
                        {
                            b[f]=true;
                        }
                        // The point lies inside the circumcircle. The triangle's three edges are
                        // saved, and the triangle is removed by moving the last one into slot f; f
                        // is decremented so that the moved triangle is tested too.
                        if(I)
                        {
                            // The buffer is grown before it has fewer than three free slots.
                            if(n+3>=i)
                            {
                                IndexEdge[] d=new IndexEdge[i+100];
                                System.Array.Copy(a,d,i);
                                i=i+100;
                                a=d;
                            }
                            a[n].P1=o[f].P1;
                            a[n].P2=o[f].P2;
                            a[n+1].P1=o[f].P2;
                            a[n+1].P2=o[f].P3;
                            a[n+2].P1=o[f].P3;
                            a[n+2].P2=o[f].P1;
                            n+=3;
                            o[f]=o[e-1];
                            b[f]=b[e-1];
                            e=e-1;
                            f=f-1;
                        }
                    }
                }
                // An edge shared by two removed triangles appears twice, in either orientation.
                // Both copies are cleared to -1, which leaves only the outline of the hole.
                for(f=0; f<n-1; f++)
                {
                    for(h=f+1; h<n; h++)
                    {
                        if(a[f].P1==a[h].P2&&a[f].P2==a[h].P1)
                        {
                            a[f].P1=-1;
                            a[f].P2=-1;
                            a[h].P1=-1;
                            a[h].P2=-1;
                        }
                        if(a[f].P1==a[h].P1&&a[f].P2==a[h].P2)
                        {
                            a[f].P1=-1;
                            a[f].P2=-1;
                            a[h].P1=-1;
                            a[h].P2=-1;
                        }
                    }
                }
                // Each surviving outline edge is joined to point r to form a new triangle.
                for(f=0; f<n; f++)
                {
                    if(a[f].P1>=0&&a[f].P2>=0)
                    {
                        if(e>=4*l)
                        {
                            return null;
                        }
                        o[e].P1=a[f].P1;
                        o[e].P2=a[f].P2;
                        o[e].P3=r;
                        b[e]=false;
                        e=e+1;
                    }
                }
            }
            // Triangles that touch any enclosing vertex are removed by swap-and-revisit. Only
            // triangles built purely from input points remain.
            for(r=0; r<e; r++)
            {
                if(o[r].P1>=l||o[r].P2>=l||o[r].P3>=l)
                {
                    o[r]=o[e-1];
                    e=e-1;
                    r=r-1;
                }
            }
            if(e<=0)
            {
                return null;
            }
            VertexTriangle3List lst=new VertexTriangle3List(e);
            for(r=0; r<e; r++)
            {
                // The triangle is built with its vertex order reversed from the index order.
                lst.Add(new VertexTriangle3(arr[o[r].P3], arr[o[r].P2], arr[o[r].P1]));
            }

            return lst;
        }
#endregion

        /// <summary>
        /// Catmull-Rom interpolation through two points, including two additional start and end point
        /// </summary>
        /// <param name="p0">Point 0 to smooth between, contains the tangent direction for p1</param>
        /// <param name="p1">Point 1 to smooth between</param>
        /// <param name="p2">Point 2 to smooth between</param>
        /// <param name="p3">Point 3 to smooth between, contains the tangent direction for p2</param>
        /// <param name="mu">Percentage between line-segment (0..1)</param>
        /// <returns>Interpolated point</returns>
        public static Vector3 CatmullRoomInterpolate(Vector3 p0, Vector3 p1, Vector3 p2, Vector3 p3, double mu)
        {
            // The tangents at p1 and p2 are the differences between their neighbours, scaled by
            // 0.7.
            Vector3 t1=(p2-p0) * 0.7 ;
            Vector3 t2=(p3-p1) * 0.7 ;

            double mu2=mu*mu;
            double mu3=mu*mu*mu;

            // Hermite basis functions. At mu=0 the result is p1, and at mu=1 it is p2. At mu=0.5
            // the weights are 0.5, 0.5, 0.125 and -0.125.
            double h1=2.0*mu3-3.0*mu2+1;
            double h2=-2.0*mu3+3.0*mu2;
            double h3=mu3-2.0*mu2+mu;
            double h4=mu3-mu2;

            Vector3 ret=new Vector3();
            ret.x=h1*p1.x + h2*p2.x + h3*t1.x + h4*t2.x;
            ret.y=h1*p1.y + h2*p2.y + h3*t1.y + h4*t2.y;
            ret.z=h1*p1.z + h2*p2.z + h3*t1.z + h4*t2.z;

            return ret;
        }
    }
}
