/*
 * Turns the entities of a CADImport drawing into V2D display objects and collects them in
 * DV2DObjList. The constructor builds a uniform scaling matrix from the shrink factor, then pushes
 * the drawing's PureExtents corners through that same matrix to get the bounds that CheckView
 * tests against. A caller passes each entity to CADEntToV2DObj, which skips hidden entities and
 * dispatches on EntType to a per-type method. Each per-type method transforms points through
 * m_Iterate.matrix, drops the whole entity if a checked point falls outside the bounds, and
 * appends the result. Exceptions are logged and swallowed, so a failing entity adds nothing and
 * conversion goes on.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

// 사이코어 2D 엔진에 대한 자료변환 모듈과 제어 모듈
namespace A
{
    /// <summary>
    /// Holds one scaling matrix, one pair of bounds and one output list, so every entity converted
    /// by an instance shares that scale and that clipping window.
    /// </summary>
    internal class CadEntityConverter
    {
        /// <summary>
        /// Slack in drawing units that CheckView allows, so a point lying exactly on the extents
        /// edge, after rounding in the matrix multiply, is still accepted.
        /// </summary>
        private const double Tolerance = 0.00001;
        private IView m_View = null;
        /// <summary>
        /// Converts world coordinates to view-manager coordinates for text. It is null when the
        /// view's ViewMan is not a ViewMan2D or reading it throws, and then both text converters
        /// return without adding anything.
        /// </summary>
        private ViewMan2D m_ViewMan = null;
        /// <summary>
        /// Shared transform state: its matrix scales every point, and its insert and angle feed the
        /// colour, layer and text-rotation lookups.
        /// </summary>
        private CADImport.CADIterate m_Iterate = null;
        private Vector3 m_Origin;
        /// <summary>
        /// Uniform scale placed on the matrix diagonal and reused by Text to scale box sizes; the
        /// constructor always overwrites the default 1.0.
        /// </summary>
        private double m_Shrink = 1.0;
        private CADImport.CADImage m_Image = null;
        /// <summary>
        /// Top-left and bottom-right of the drawing extents after scaling, in the same space as the
        /// transformed entity points; CheckView assumes Y grows upward, so TopLeft.Y is the larger
        /// Y.
        /// </summary>
        private CADImport.DPoint m_TopLeft;
        private CADImport.DPoint m_BottomRight;

        /// <summary>
        /// Output of every conversion. Each per-type method only appends to it, so objects
        /// accumulate across calls until ClearV2DObjList is called.
        /// </summary>
        public V2DObjectList DV2DObjList = new V2DObjectList();

        public CadEntityConverter(IView View, CADImport.CADImage CImg, double dShrink)
        {
            this.m_View = View;
            this.m_Image = CImg;
            this.m_Shrink = dShrink;
            try
            {
                // `as` yields null rather than throwing when ViewMan is some other type; the catch
                // covers the case where reading View.ViewMap.ViewMan itself throws.
                m_ViewMan = View.ViewMap.ViewMan as ViewMan2D;
            }
            catch
            {
                m_ViewMan = null;
            }

            // Must run before the two lines below, which read m_Iterate.matrix. For example, with
            // shrink 0.5 an extents corner at (0,100) becomes (0,50).
            bool bRtn = GetCADIterate();
            m_TopLeft = this.m_Iterate.matrix.PtXMat(CImg.PureExtents.TopLeft);
            m_BottomRight = this.m_Iterate.matrix.PtXMat(CImg.PureExtents.BottomRight);
        }

        public void ClearV2DObjList()
        {
            this.DV2DObjList.Clear();

            return;
        }

        public CADImport.CADIterate CADIterate
        {
            get
            {
                return this.m_Iterate;
            }
        }

        public CADImport.CADImage CADImage
        {
            get
            {
                return this.m_Image;
            }
        }

        #region 데이타베이스로 CADEntity 객체를 변환하는 함수

        /// <summary>
        /// Entry point for one entity. Entity must not be null. Types not listed in the switch
        /// produce no object.
        /// </summary>
        public void CADEntToV2DObj(CADImport.CADEntity Entity)
        {
            if (!Entity.Visibility) return;

            // Entities on a layer that is switched off or frozen are skipped before any state is
            // touched; an entity with no layer passes this test.
            if (Entity.Layer != null &&
                (((CADImport.CADPlotEntity)Entity.Layer).Visible == false || Entity.Layer.Frozen == true))
            {
                return;
            }

            // Runs for every entity before dispatch. m_Iterate is passed by ref, so the library
            // may update the shared iterate that all converters read.
            CADImport.CADConst.DoScale2D(ref m_Iterate);

            CADImport.CADLayer aLayer = CADImport.CADConst.EntLayer(Entity, m_Iterate.insert);

            // SPLINE and XLINE share the spline path; TEXT, MTEXT and TEXTSTYLE all go through
            // TextCorrect. If an entity is not of the class its type tag implies, `as` passes
            // null, and the callee's try/catch logs the resulting exception.
            switch (Entity.EntType)
            {
                #region 기본도형
                case CADImport.EntityType.ENTTYPE_LINE:
                    Line(Entity as CADImport.CADLine);
                    break;
                case CADImport.EntityType.ENTTYPE_SOLID:
                    Solid(Entity as CADImport.CADSolid);
                    break;
                case CADImport.EntityType.ENTTYPE_ELLIPSE:
                    Ellipse(Entity as CADImport.CADEllipse);
                    break;
                case CADImport.EntityType.ENTTYPE_ARC:
                    Arc(Entity as CADImport.CADArc);
                    break;
                case CADImport.EntityType.ENTTYPE_CIRCLE:
                    Circle(Entity as CADImport.CADCircle);
                    break;
                case CADImport.EntityType.ENTTYPE_SPLINE:
                case CADImport.EntityType.ENTTYPE_XLINE:
                    Spline(Entity as CADImport.CADSpline);
                    break;
                case CADImport.EntityType.ENTTYPE_POLYGON:
                    Polygon(Entity as CADImport.CADCurvePolygon);
                    break;
                case CADImport.EntityType.ENTTYPE_LWPOLYLINE:
                case CADImport.EntityType.ENTTYPE_POLYLINE:
                    PolyLine(Entity as CADImport.CADPolyLine);
                    break;
                case CADImport.EntityType.ENTTYPE_3DPOLYLINE:
                    PolyLine(Entity as CADImport.CADPolyLine);
                    break;
                case CADImport.EntityType.ENTTYPE_TEXTSTYLE:
                case CADImport.EntityType.ENTTYPE_MTEXT:
                case CADImport.EntityType.ENTTYPE_TEXT:
                    TextCorrect(Entity as CADImport.CADText);
                    break;
                case CADImport.EntityType.ENTTYPE_HATCH:
                    Hatch(Entity as CADImport.CADHatch);
                    break;
                case CADImport.EntityType.ENTTYPE_IMAGEENT:
                    ImageEnt(Entity as CADImport.CADImageEnt);
                    break;
                #endregion
            }
        }

        #endregion

        #region CADIterate 객체를 설정하는 함수
        /// <summary>
        /// Builds the only transform this class uses: the three diagonal entries are set to
        /// m_Shrink, so x, y and z are all scaled by the same factor. Entries not set here keep
        /// whatever a new CADMatrix holds. Returns false after logging if construction throws.
        /// </summary>
        private bool GetCADIterate()
        {
            try
            {
                this.m_Iterate = new CADImport.CADIterate();
                CADImport.CADMatrix m = new CADImport.CADMatrix();

                m[0, 0] = this.m_Shrink;
                m[1, 1] = this.m_Shrink;
                m[2, 2] = this.m_Shrink;

                this.m_Iterate.matrix = m;

                return true;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            return false;
        }
        #endregion

        #region 엔티티의 색상을 구하는 함수
        /// <summary>
        /// Resolves the entity's colour through the iterate's insert context and forces alpha to
        /// 255. Pure white (255,255,255) is the only colour remapped, to black; for example yellow
        /// (255,255,0) is returned unchanged. Returns black if the lookup throws.
        /// </summary>
        private Color GetColor(CADImport.CADEntity Entity)
        {
            try
            {
                Color aColor = CADImport.CADConst.EntColor(Entity, m_Iterate.insert);
                aColor = Color.FromArgb(255, aColor);

                if(aColor.R == 0xff)
                {
                    switch (aColor.G)
                    {
                        case 0xff:
                            {
                                if (aColor.B == 0xff) return Color.Black;
                                break;
                            }

                        default:
                            break;
                    }
                }

                return aColor;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return Color.Black;
            }
        }

        private double GetShrink()
        {
            return this.m_Shrink;
        }

        /// <summary>
        /// Accepts a point inside the scaled extents, widened by Tolerance on each side. For
        /// example, with TopLeft (0,50) and BottomRight (200,0), the point (200.000005,10) passes
        /// but (200.1,10) fails. Z is not tested.
        /// </summary>
        private bool CheckView(CADImport.DPoint Point)
        { // 점이 도면 범위 내에 있는가?
            if (Point.X < this.m_TopLeft.X - CadEntityConverter.Tolerance) return false;
            if (Point.Y > this.m_TopLeft.Y + CadEntityConverter.Tolerance) return false;
            if (Point.X > this.m_BottomRight.X + CadEntityConverter.Tolerance) return false;
            if (Point.Y < this.m_BottomRight.Y - CadEntityConverter.Tolerance) return false;

            return true;
        }

        #endregion

        #region 개별엔티티 데이타베이스 변환함수

        /// <summary>
        /// The only converter that refuses entities with no layer. Both endpoints must lie inside
        /// the bounds, or the line is dropped.
        /// </summary>
        private void Line(CADImport.CADLine aLine)
        {
            #region try~catch
            try
            {
                if (aLine.Layer == null) return; // Layer 가 없으면 DB로 삽입할 수 없음.

                CADImport.DPoint aDPoint1 = this.m_Iterate.matrix.PtXMat(aLine.Point);
                CADImport.DPoint aDPoint2 = this.m_Iterate.matrix.PtXMat(aLine.Point1);

                if (!CheckView(aDPoint1)) return;
                if (!CheckView(aDPoint2)) return;

                Line2 aLine2 = new Line2(aDPoint1.X, aDPoint1.Y, aDPoint2.X, aDPoint2.Y);

                // A degenerate line shorter than 0.00001 cannot be drawn as a segment, so it
                // becomes a point marker at the first endpoint with the line's colour.
                if (aLine2.Length < 0.00001)
                {
                    MarkerProperties aMarkerProp = new MarkerProperties();
                    aMarkerProp.MarkerColor = GetColor(aLine);
                    V2DObject aV2DPoint = new V2DPoint(new Vector2(aDPoint1.X, aDPoint1.Y), aMarkerProp, V2DObject.defaultBehaviorFlags);
                    int nIndex = this.DV2DObjList.Add(aV2DPoint);
                }
                else
                {
                    LineProperties aLineProp = new LineProperties();
                    aLineProp.LineColor = GetColor(aLine);
                    V2DObject aV2DLine = new V2DLine(aLine2, aLineProp, V2DObject.defaultBehaviorFlags);
                    int nIndex = this.DV2DObjList.Add(aV2DLine);
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            #endregion
        }

        /// <summary>
        /// Outlines a four-corner solid as a closed unfilled polygon. The outline is always black,
        /// whatever the entity's colour, and all four corners must be inside the bounds.
        /// </summary>
        private void Solid(CADImport.CADSolid Solid)
        {
            #region try~catch
            try
            {
                LineProperties aLineProp = new LineProperties();
                aLineProp.LineColor = Color.Black;
                               
                CADImport.DPoint aPt1 = this.m_Iterate.matrix.PtXMat(Solid.Point);
                CADImport.DPoint aPt2 = this.m_Iterate.matrix.PtXMat(Solid.Point1);
                CADImport.DPoint aPt3 = this.m_Iterate.matrix.PtXMat(Solid.Point2);
                CADImport.DPoint aPt4 = this.m_Iterate.matrix.PtXMat(Solid.Point3);

                if(!CheckView(aPt1)) return;
                if(!CheckView(aPt2)) return;
                if(!CheckView(aPt3)) return;
                if(!CheckView(aPt4)) return;

                Poly2 aP2 = new Poly2();
                // Corners are added as Point, Point1, Point3, Point2. Solid corners are stored in
                // crossing order, so swapping the last two makes the outline run around the quad
                // instead of forming a bow tie.
                int nIndex = aP2.Points.Add(new Vector2(aPt1.X, aPt1.Y));
                nIndex = aP2.Points.Add(new Vector2(aPt2.X, aPt2.Y));
                nIndex = aP2.Points.Add(new Vector2(aPt4.X, aPt4.Y));
                nIndex = aP2.Points.Add(new Vector2(aPt3.X, aPt3.Y));

                // If the polygon library rejects the shape, nothing is added for this solid.
                if (aP2.IsValid == false) return;
                aP2.Closed = true;

                V2DObject aV2DPoly = new V2DPolygon(aP2, FillProperties.Empty, aLineProp, V2DObject.defaultBehaviorFlags);
                nIndex = this.DV2DObjList.Add(aV2DPoly);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            #endregion
        }

        /// <summary>
        /// Each boundary becomes its own unfilled polygon with the entity's colour. A single point
        /// outside the bounds returns out of the whole method, so boundaries already built are
        /// dropped too.
        /// </summary>
        private void Polygon(CADImport.CADCurvePolygon aPolygon)
        {
            #region try~catch
            try
            {
                LineProperties aLineProp = new LineProperties();
                aLineProp.LineColor = GetColor(aPolygon);
                
                Poly2List aP2List = new Poly2List();

                foreach (var aBoundary in aPolygon.Boundaries)
                {
                    Poly2 aP2 = new Poly2();
                    foreach (var aPoint in aBoundary)
                    {
                        CADImport.DPoint aPt = this.m_Iterate.matrix.PtXMat(new CADImport.DPoint(aPoint));
                        if (!CheckView(aPt)) return;
                        aP2.AddPoint(new Vector2(aPt.X, aPt.Y));
                    }

                    // An empty boundary makes this index -1, which throws; the catch logs it and
                    // the entity adds nothing.
                    Vector2 vPt = aP2.Points[aP2.Points.Count - 1];

                    // A boundary whose last point repeats its first, within 0.00001, is closed and
                    // the duplicate removed. For example, a square given as 5 points with the 5th
                    // equal to the 1st ends up as 4 points, closed.
                    if (vPt.GetDistanceTo(aP2.Points[0]) < 0.00001)
                    {
                        aP2.Points.Remove(vPt);
                        aP2.Closed = true;
                    }
                    else
                    {
                        aP2.Closed = false;
                    }

                    // Boundaries left with one point or none are not drawable and are skipped.
                    if (aP2.PointCount > 1)
                    {
                        int nIndex = aP2List.Add(aP2);
                    }

                } // foreach

                foreach (Poly2 aP2 in aP2List)
                {
                    if (aP2.PointCount > 1)
                    {
                        V2DObject aV2DPolygon = new V2DPolygon(aP2, FillProperties.Empty, aLineProp, V2DObject.defaultBehaviorFlags);
                        int nIndex = this.DV2DObjList.Add(aV2DPolygon);
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            #endregion
        }

        /// <summary>
        /// Builds one unfilled polygon from PolyPoints. Every point must pass CheckView. An empty
        /// point list throws at the Points[Count-1] read below and is logged.
        /// </summary>
        private void PolyLine(CADImport.CADPolyLine aPolyLine)
        {
            #region try~catch
            try
            {
                LineProperties aLineProp = new LineProperties();
                aLineProp.LineColor = GetColor(aPolyLine);

                Poly2 aP2 = new Poly2();
                foreach (var aPoint in aPolyLine.PolyPoints)
                {
                    CADImport.DPoint aPt = this.m_Iterate.matrix.PtXMat(aPoint);
                    if (!CheckView(aPt)) return;

                    bool bAdded = aP2.AddPoint(new Vector2(aPt.X, aPt.Y));
                }

                Vector2 vPt = aP2.Points[aP2.Points.Count - 1];

                // Closure is chosen in priority order. M-closed keeps every point and closes.
                // N-closed drops the last point and closes. Otherwise the first and last points
                // are compared, and if they coincide within 0.00001 the duplicate is dropped and
                // the shape closed. Anything else stays open.
                if (aPolyLine.IsMeshMClosed)
                {
                    aP2.Closed = true;
                }
                else if (aPolyLine.IsMeshNClosed)
                {
                    aP2.Points.Remove(vPt);
                    aP2.Closed = true;
                }
                else if (vPt.GetDistanceTo(aP2.Points[0]) < 0.00001)
                {
                    aP2.Points.Remove(vPt);
                    aP2.Closed = true;
                }
                else
                {
                    aP2.Closed = false;
                }


                if (aP2.IsValid == false) return;

                V2DObject aV2DPoly = new V2DPolygon(aP2, FillProperties.Empty, aLineProp, V2DObject.defaultBehaviorFlags);
                int nIndex2 = this.DV2DObjList.Add(aV2DPoly);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            #endregion
        }

        /// <summary>
        /// Draws the arc from its precomputed PolyPoints rather than from its centre and radius. If
        /// the list is empty, nothing is added. Z is carried into Poly3 and then handed to Poly2
        /// for the V2DArc.
        /// </summary>
        private void Arc(CADImport.CADArc aArc)
        {
            #region try~catch
            try
            {
                LineProperties aLineProp = new LineProperties();
                aLineProp.LineColor = GetColor(aArc);

                CADImport.DPoint tempPoint = this.m_Iterate.matrix.PtXMat(aArc.Point);

                CADImport.DPoint aPt = this.m_Iterate.matrix.PtXMat(aArc.StartPoint);
                CADImport.DPoint aPt1 = this.m_Iterate.matrix.PtXMat(aArc.EndPoint);

                double dLen = aArc.Radius;
                double dShrink = GetShrink();


                #region 임시 Arc 처리

                if (aArc.PolyPoints.Count > 0)
                {
                    Poly3 aP3 = new Poly3();
                    foreach (CADImport.DPoint aPoint in aArc.PolyPoints)
                    {
                        CADImport.DPoint aPt2 = this.m_Iterate.matrix.PtXMat(aPoint);
                        if (!CheckView(aPt2)) return;

                        int nIndex = aP3.Points.Add(new Vector3(aPt2.X, aPt2.Y, aPt2.Z));
                    }
                    V2DObject aV2DArc = new V2DArc(new Poly2(aP3), FillProperties.Empty, aLineProp, V2DObject.defaultBehaviorFlags);
                    int nIndex2 = this.DV2DObjList.Add(aV2DArc);
                }
                #endregion
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            #endregion
        }


        /// <summary>
        /// Same approach as Arc: the circle is rebuilt from its precomputed PolyPoints as a V2DArc,
        /// and one point outside the bounds drops the whole circle.
        /// </summary>
        private void Circle(CADImport.CADCircle aCircle)
        {
            #region try~catch
            try
            {
                LineProperties aLineProp = new LineProperties();
                aLineProp.LineColor = GetColor(aCircle);

                CADImport.DPoint aPt = this.m_Iterate.matrix.PtXMat(aCircle.Point);
                double dLen = aCircle.Radius;
                double dShrink = GetShrink();


                #region 임시 Arc 처리

                if (aCircle.PolyPoints.Count > 0)
                {
                    Poly3 aP3 = new Poly3();
                    foreach (CADImport.DPoint aPoint in aCircle.PolyPoints)
                    {
                        CADImport.DPoint aPt2 = this.m_Iterate.matrix.PtXMat(aPoint);
                        if (!CheckView(aPt2)) return;

                        aP3.Points.Add(new Vector3(aPt2.X, aPt2.Y, aPt2.Z));   
                    }
                    V2DObject aV2DArc = new V2DArc(new Poly2(aP3), FillProperties.Empty, aLineProp, V2DObject.defaultBehaviorFlags);
                    this.DV2DObjList.Add(aV2DArc);
                }
                #endregion
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            #endregion
        }

        /// <summary>
        /// Same approach as Arc: the ellipse is drawn from its PolyPoints, and nothing is added
        /// when the list is empty.
        /// </summary>
        private void Ellipse(CADImport.CADEllipse aEllipse)
        {
            #region try~catch
            try
            {
                LineProperties aLineProp = new LineProperties();
                aLineProp.LineColor = GetColor(aEllipse);

                CADImport.DPoint aPt = this.m_Iterate.matrix.PtXMat(aEllipse.Point);
                double dLen = aEllipse.Radius;
                double dShrink = GetShrink();


                #region 임시 Arc 처리

                if (aEllipse.PolyPoints.Count > 0)
                {
                    Poly3 aP3 = new Poly3();
                    foreach (CADImport.DPoint aPoint in aEllipse.PolyPoints)
                    {
                        CADImport.DPoint aPt2 = this.m_Iterate.matrix.PtXMat(aPoint);
                        if (!CheckView(aPt2)) return;

                        int nIndex = aP3.Points.Add(new Vector3(aPt2.X, aPt2.Y, aPt2.Z));   
                    }
                    V2DObject aV2DArc = new V2DArc(new Poly2(aP3), FillProperties.Empty, aLineProp, V2DObject.defaultBehaviorFlags);
                    int nIndex2 = this.DV2DObjList.Add(aV2DArc);
                }
                #endregion
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            #endregion
        }
        
        
        /// <summary>
        /// True when the angles differ and are not exactly one full turn apart. For example, (0, π)
        /// gives true and (0, 2π) gives false. Closeness is decided by Util.NearEqual.
        /// </summary>
        private bool DiffAngle(double d1, double d2)
        {
            return (!Util.NearEqual(d1, d2) && !Util.NearEqual((d2 - d1), (2 * System.Math.PI)));
        }

        /// <summary>
        /// Feeds the transformed PolyPoints to Spline3 and draws whatever polyline Discretize
        /// returns as a V2DArc. A null result adds nothing.
        /// </summary>
        private void Spline(CADImport.CADSpline aSpline)
        {
            #region try~catch
            try
            {
                LineProperties aLineProp = new LineProperties();
                aLineProp.LineColor = GetColor(aSpline);

                Spline3 aS3 = new Spline3();

                foreach (CADImport.DPoint aPoint in aSpline.PolyPoints)
                {
                    CADImport.DPoint aPt3 = this.m_Iterate.matrix.PtXMat(aPoint);
                    if (!CheckView(aPt3)) return;

                    int nIndex = aS3.Points.Add(new Vector3(aPt3.X, aPt3.Y, aPt3.Z));
                }

                Poly3 aP3 = aS3.Discretize();

                if (aP3 == null) return;

                V2DObject aV2DArc = new V2DArc(new Poly2(aP3), FillProperties.Empty, aLineProp, V2DObject.defaultBehaviorFlags);
                int nIndex2 = this.DV2DObjList.Add(aV2DArc);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            #endregion
        }

        /// <summary>
        /// Places text at its transformed start point. Width and height come from Box scaled by
        /// m_Shrink, and text outside 0.001 to 100 in either size is skipped. This path does not
        /// test the bounds with CheckView.
        /// </summary>
        private void Text(CADImport.CADText aText)
        {
            #region try~catch
            try
            {
                if (CADImage.TextVisible == false)
                {
                    return;
                }

                if (m_ViewMan == null) return;

                CADImport.DPoint aPt = this.m_Iterate.matrix.PtXMat(aText.StartPoint);
                // Rotation in degrees plus the iterate angle, converted to radians; for example 90
                // degrees gives π/2.
                double dAng = ((aText.Rotation + m_Iterate.angle) * System.Math.PI) / 180;
                CADImport.DRect aRect = aText.Box;
                double dLeft = aRect.left;
                double dTop = aRect.top; double dZ1 = aRect.z1;

                aRect = aText.Box;
                CADImport.DPoint aPt3 = new CADImport.DPoint(dLeft, dTop, dZ1);

                double dRight = aRect.right;
                aRect = aText.Box;
                double dBottom = aRect.bottom;
                CADImport.DPoint aPt2 = new CADImport.DPoint(dRight, dBottom, aRect.z2);

                double dWid = aText.Box.Width * GetShrink();
                double dHei = System.Math.Abs(aText.Box.Height * GetShrink());

                double minConstrain = 0.001;
                double maxConstrain = 100;

                //----  크기가 비상식적으로 클 때 도면 텍스트 안그리기
                if (dWid < minConstrain || dWid > maxConstrain) return;
                if (dHei < minConstrain || dHei > maxConstrain) return;

                Color aColor = GetColor(aText);

                Font aFont = new Font(aText.FontName, 1f, aText.TextStyle);
                float fFontHeight = aFont.GetHeight();

                // Unit normal to the text direction (cos, sin), used to shift the anchor
                // perpendicular to the baseline.
                Vector2 vAdjustVec = new Vector2(-System.Math.Sin(dAng), System.Math.Cos(dAng));

                // Height is first scaled by the 1-point font's line height, then the offset is
                // (fontHeight-1)*height/2. For example, box height 2, shrink 1 and font height 1.5
                // give height 3 and an offset of 0.75, which at angle 0 moves the anchor down by
                // 0.75.
                dHei *= fFontHeight;
                vAdjustVec *= (fFontHeight - 1) * dHei * 0.5;

                V2DText aText2 = new V2DText(new Vector2(m_ViewMan.WCtoViewManC(new Vector3(aPt.X, aPt.Y, aPt.Z))) - vAdjustVec,
                    aText.Text, aFont, dHei, dWid, true, dAng, aColor, 1, HAlignment.Left, VAlignment.Bottom, V2DObjectBehaviorFlags.Selectable, 10);
                aText2.Visible = true;
                int nIndex = this.DV2DObjList.Add(aText2);
            }
            catch (System.Exception e1)
            {
                Logging.Log(this, e1.StackTrace, LoggingType.Error);
            }
            #endregion
        }

        /// <summary>
        /// Text conversion used by CADEntToV2DObj. The four Box corners, all taken at z1, and the
        /// box centre are transformed through the matrix. Only the centre must lie inside the
        /// bounds.
        /// </summary>
        private void TextCorrect(CADImport.CADText aText)
        {
            #region try~catch
            try
            {
                if (CADImage.TextVisible == false)
                {
                    return;
                }

                if (m_ViewMan == null) return;

                CADImport.DPoint aPt = this.m_Iterate.matrix.PtXMat(aText.StartPoint);
                double dAng = ((aText.Rotation + m_Iterate.angle) * System.Math.PI) / 180;

                CADImport.CADMatrix aMat = this.m_Iterate.matrix;
                double dLeft = aText.Box.left;
                double dBottom = aText.Box.bottom;
                double dZ1 = aText.Box.z1;
                CADImport.DPoint aPt3 = aMat.PtXMat(new CADImport.DPoint(dLeft, dBottom, dZ1));

                aMat = this.m_Iterate.matrix;
                double dRight = aText.Box.right;
                double dBottom2 = aText.Box.bottom;
                double dZ1_2 = aText.Box.z1;

                CADImport.DPoint aPt4 = aMat.PtXMat(new CADImport.DPoint(dRight, dBottom2, dZ1_2));

                aMat = this.m_Iterate.matrix;
                double dRight2 = aText.Box.right;
                double dTop = aText.Box.top;
                double dZ1_3 = aText.Box.z1;

                CADImport.DPoint aPt5 = aMat.PtXMat(new CADImport.DPoint(dRight2, dTop, dZ1_3));
				
                aMat = this.m_Iterate.matrix;
                double dLeft2 = aText.Box.left;
                double dTop2 = aText.Box.top;
                double dZ1_4 = aText.Box.z1;

                CADImport.DPoint aPt6 = aMat.PtXMat(new CADImport.DPoint(dLeft2, dTop2, dZ1_4));
                CADImport.DPoint aPt7 = this.m_Iterate.matrix.PtXMat(aText.Box.Center);
                if (!CheckView(aPt7)) return;

                // Combines a translation by minus the centre with a Z rotation by dAng, so the
                // four corners below are expressed relative to the centre and rotated.
                Matrix34 aMat2 = Matrix34.Translation(-aPt7.X, -aPt7.Y, -aPt7.Z) * Matrix34.RotationZ(dAng);
                Vector3 vPt = aMat2.MultPoint(aPt3.X, aPt3.Y, aPt3.Z);
                Vector3 vPt2 = aMat2.MultPoint(aPt4.X, aPt4.Y, aPt4.Z);
                Vector3 vPt3 = aMat2.MultPoint(aPt5.X, aPt5.Y, aPt5.Z);
                Vector3 vPt4 = aMat2.MultPoint(aPt6.X, aPt6.Y, aPt6.Z);
				
                // Midpoint of the transformed bottom-left and top-left corners, which is the
                // middle of the left edge. It is not rotated. Together with HAlignment.Left and
                // VAlignment.Center it anchors the text at its left middle.
                Vector3 vCenter = (new Vector3(aPt3.X, aPt3.Y, aPt3.Z) + new Vector3(aPt6.X, aPt6.Y, aPt6.Z)) * 0.5;

                Vector2 vTextLoc = new Vector2(m_ViewMan.WCtoViewManC(vCenter));                
                Vector2 vTextLoc2 = new Vector2(m_ViewMan.WCtoViewManC(vPt));
                Vector2 vTextLoc3 = new Vector2(m_ViewMan.WCtoViewManC(vPt2));
                Vector2 vTextLoc4 = new Vector2(m_ViewMan.WCtoViewManC(vPt3));
                Vector2 vTextLoc5 = new Vector2(m_ViewMan.WCtoViewManC(vPt4));

                // Size is the rotated top-right corner minus the rotated bottom-left corner, both
                // in view-manager coordinates. A size that comes out negative on either axis fails
                // the 0.001 minimum below, and the text is skipped.
                Vector2 vTextSize = vTextLoc4 - vTextLoc2;

                double dWdith = vTextSize.x;
                double dHeight = vTextSize.y;

                //----  크기가 비상식적으로 클 때 도면 텍스트 안그리기

                double minConstrain = 0.001;
                double maxConstrain = 100;
                if (dWdith < minConstrain || dWdith > maxConstrain) return;
                if (dHeight < minConstrain || dHeight > maxConstrain) return;				
				
                Color aColor = GetColor(aText);

                Font aFont = new Font(aText.FontName, 1f, aText.TextStyle);
                float fFontHeight = aFont.GetHeight();

                V2DText aText2 = new V2DText(vTextLoc, aText.Text, aFont, dHeight, dWdith, true, dAng, aColor, 1, HAlignment.Left, VAlignment.Center, V2DObjectBehaviorFlags.Selectable, 10);
                aText2.Visible = true;
                this.DV2DObjList.Add(aText2);
            }
            catch (System.Exception e1)
            {
                Logging.Log(this, e1.StackTrace, LoggingType.Error);
            }
            #endregion
        }
		
        /// <summary>
        /// ParsedLines is read as consecutive start/end point pairs, all of which become one
        /// multi-line object. Only each start point is checked against the bounds. An odd count
        /// makes the last i+1 read out of range, which is logged, and then nothing is added.
        /// </summary>
        private void Hatch(CADImport.CADHatch aHatch)
        {
            #region try~catch
            try
            {
                int nnn = aHatch.ParsedLines.Count;
                if (nnn < 1) return;

                LineProperties aLineProp = new LineProperties();
                aLineProp.LineColor = GetColor(aHatch);
                
                Line2List aL2 = new Line2List();

                for (int i = 0; i < nnn; i += 2)
                {
                    CADImport.DPoint aPoint1 = this.m_Iterate.matrix.PtXMat((CADImport.DPoint)aHatch.ParsedLines[i]);
                    if (!CheckView(aPoint1)) return;

                    CADImport.DPoint aPoint2 = this.m_Iterate.matrix.PtXMat((CADImport.DPoint)aHatch.ParsedLines[i + 1]);

                    int nIndex = aL2.Add(new Line2(aPoint1.X, aPoint1.Y, aPoint2.X,
                                          aPoint2.Y));
                }
                V2DMultiLines aV2DMLines = new V2DMultiLines(aL2, aLineProp, V2DObject.defaultBehaviorFlags);
                this.DV2DObjList.Add(aV2DMLines);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            #endregion
        }

        /// <summary>
        /// Places the entity's Picture as a texture-filled quad with no outline. The four corners
        /// must be inside the bounds and are added in the same swapped order as Solid so the quad
        /// does not cross itself.
        /// </summary>
        private void ImageEnt(CADImport.CADImageEnt aImageEnt)
        {
            #region try~catch
            try
            {
                LineProperties aLineProp = new LineProperties();

                CADImport.DPoint aPoint1 = this.m_Iterate.matrix.PtXMat(aImageEnt.Point);
                CADImport.DPoint aPoint2 = this.m_Iterate.matrix.PtXMat(aImageEnt.Point1);
                CADImport.DPoint aPoint3 = this.m_Iterate.matrix.PtXMat(aImageEnt.Point2);
                CADImport.DPoint aPoint4 = this.m_Iterate.matrix.PtXMat(aImageEnt.Point3);

                if(!CheckView(aPoint1)) return;
                if(!CheckView(aPoint2)) return;
                if(!CheckView(aPoint3)) return;
                if(!CheckView(aPoint4)) return;

                Poly3 aP3 = new Poly3();
                int nIndex = aP3.Points.Add(new Vector3(aPoint1.X, aPoint1.Y, aPoint1.Z));
                nIndex = aP3.Points.Add(new Vector3(aPoint2.X, aPoint2.Y, aPoint2.Z));
                nIndex = aP3.Points.Add(new Vector3(aPoint4.X, aPoint4.Y, aPoint4.Z));
                nIndex = aP3.Points.Add(new Vector3(aPoint3.X, aPoint3.Y, aPoint3.Z));
                aP3.Closed = true;

                // aLineProp serves only to carry the fill settings; the image object itself is
                // given LineProperties.Empty as its outline.
                aLineProp.FillProperties = new FillProperties();
                aLineProp.FillProperties.Image = aImageEnt.Picture;
                aLineProp.FillProperties.FillStyle = FillStyle.Texture;

                V2DImage aImageObj = new V2DImage(new Poly2(aP3), aLineProp.FillProperties, LineProperties.Empty, V2DObject.defaultBehaviorFlags);
                int nIndex2 = this.DV2DObjList.Add(aImageObj);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            #endregion
        }
        #endregion // 개별엔티티 데이타베이스 변환함수
    }
}
