/*
 * Describes a stair landing attached to one curve element of a staircase. It runs along the
 * walking line from the parent's start minus mOffsetStart to mEndX plus mOffsetEnd. At each of
 * those distances, the walking line's jaMoved gives a cross line, and GetEleBeiPos finds where
 * that line meets a border curve. The results feed a landing outline, a set of border distances or
 * a cutting rectangle. CreateRailSolids separately samples a rail curve between two distances,
 * places it at mLevelZ and sweeps a rail cross-section along it into solids.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CySolid.Collections;
using Brivelin.CySolid;
using Brivelin.CyMath.Collections;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Solids;
using System.Diagnostics;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
    public class LandingElement
    {
        #region Pubklic Fields

        /// <summary>
        /// Curve element the landing is attached to; its StartX is the base for the landing start.
        /// </summary>
        public CurveBaseEle mParent = null;
        /// <summary>
        /// Staircase that supplies the walking line and materials in GetBorderDistances and
        /// CreateRailSolids. GetPoly2 and CreateDiffPoly2 use the staircase passed to them instead.
        /// </summary>
        public StaircaseBase mParentStair = null;

        /// <summary>
        /// Extensions beyond the parent's span: mOffsetStart is taken off the start, and mOffsetEnd
        /// is added to the end.
        /// </summary>
        public double mOffsetStart = 0;
        public double mOffsetEnd = 0;
        /// <summary>
        /// Height at which CreateRailSolids places the sampled rail path before the rail's own
        /// height offset is added.
        /// </summary>
        public double mLevelZ = 0;
        /// <summary>
        /// Landing end on the walking line, copied from the parent's EndX at construction and not
        /// refreshed if the parent changes later.
        /// </summary>
        public double mEndX = 0;

        #endregion

        #region Constructors

        public LandingElement(CurveBaseEle parentEle, StaircaseBase parentStair)
        {
            mParent = parentEle;
            mParentStair = parentStair;

            mEndX = parentEle.EndX;
        }




        #endregion


        /// <summary>
        /// Builds a rectangle across the walking line at the landing start, sized from the gap
        /// between the cross line's first point and where that line meets the left border. A failed
        /// jaMoved or missed border gives null.
        /// </summary>
        public Poly2 CreateDiffPoly2(StaircaseBase stair)
        {
            int nIndex = -1;
            double d = this.mParent.StartX - this.mOffsetStart;
            Line2 line2 = new Line2();
            stair.CurveWalkingLine.jaMoved(d, 0, 0.05, ref line2.p1, ref line2.p2, ref nIndex);
            if (nIndex < 0)
            {
                return null;
            }
            Vector2 pt1 = new Vector2();
            double num = 0;
            if (stair.CurveBorderLeft.GetEleBeiPos(line2.p1, line2.p2, ref num, ref pt1, 1E-08) < 0)
            {
                return null;
            }
            // With p1 (0,0) and the border hit at (1,0), vector is (-2,0), giving corners (2,0),
            // (-2,0), (-2,-2) and (2,-2): four along the cross line and two deep.
            Vector2 vector = (line2.p1 - pt1) * 2;
            Vector2 vector1 = line2.p1 - vector;
            Vector2 vector2 = line2.p1 + vector;
            Vector2 vector3 = new Vector2(-vector.y, vector.x);
            Poly2 poly2 = new Poly2();
            int num1 = poly2.Points.Add(vector1);
            int num2 = poly2.Points.Add(vector2);
            int num3 = poly2.Points.Add(vector2 + vector3);
            int num4 = poly2.Points.Add(vector1 + vector3);
            return poly2;
        }

        /// <summary>
        /// Builds the landing outline from the stretch it covers on the left and right borders.
        /// Exceptions are logged with their stack trace and give null.
        /// </summary>
        public Poly2 GetPoly2(StaircaseBase stair)
        {
            try
            {
                int nIndex = -1;
                int nIndex2 = -1;
                double d = this.mParent.StartX - this.mOffsetStart;
                double d2 = this.mEndX + this.mOffsetEnd;
                Line2 line2 = new Line2();
                Line2 line2_2 = new Line2();
                //Вычисляем лины разбивки
                stair.CurveWalkingLine.jaMoved(d, 0, 0.05, ref line2.p1, ref line2.p2, ref nIndex);
                stair.CurveWalkingLine.jaMoved(d2, 0, 0.05, ref line2_2.p1, ref line2_2.p2, ref nIndex2);

                //Вычисляем точки пересечения
                if (nIndex < 0 || nIndex2 < 0) return null;

                Vector2 pt1 = new Vector2();
                double d11 = 0, d12 = 0;
                
                double d21 = 0, d22 = 0;
                // pt1 is overwritten by each call and only the four distances are used; a cross
                // line that misses either border makes the outline null.
                if (stair.CurveBorderLeft.GetEleBeiPos(line2.p1, line2.p2, ref d11, ref pt1, 1E-08) < 0) return null;
                if (stair.CurveBorderLeft.GetEleBeiPos(line2_2.p1, line2_2.p2, ref d12, ref pt1, 1E-08) < 0) return null;
                if (stair.CurveBorderRight.GetEleBeiPos(line2.p1, line2.p2, ref d21, ref pt1, 1E-08) < 0) return null;
                if (stair.CurveBorderRight.GetEleBeiPos(line2_2.p1, line2_2.p2, ref d22, ref pt1, 1E-08) < 0) return null;

                // The left start and end distances and the right start and end distances bound the
                // landing on each border curve.
                return StairStepBase.GetPoly2(0, d11, d12, stair.CurveBorderLeft, d21, d22, stair.CurveBorderRight);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Returns the landing's start and end distances on the two given border curves, using the
        /// parent staircase's walking line.
        /// </summary>
        internal bool GetBorderDistances(StairCurve leftCurve, StairCurve rightCurve, out double leftStart, out double leftEnd, out double rightStart, out double rightEnd)
        {
            // Outputs start at 0, so a false result leaves zeros or the values already found
            // before the failing step.
            leftStart = leftEnd = rightStart = rightEnd = 0;

            try
            {
                int nIndex = -1;
                int nIndex2 = -1;
                double d = this.mParent.StartX - this.mOffsetStart;
                double d2 = this.mEndX + this.mOffsetEnd;
                Line2 line2 = new Line2();
                Line2 line2_2 = new Line2();
                //Вычисляем лины разбивки
                mParentStair.CurveWalkingLine.jaMoved(d, 0, 0.05, ref line2.p1, ref line2.p2, ref nIndex);
                mParentStair.CurveWalkingLine.jaMoved(d2, 0, 0.05, ref line2_2.p1, ref line2_2.p2, ref nIndex2);

                //Вычисляем точки пересечения
                if (nIndex < 0 || nIndex2 < 0) return false;

                Vector2 point2P = new Vector2();
                if (leftCurve.GetEleBeiPos(line2.p1, line2.p2, ref leftStart, ref point2P, 1E-08) < 0) return false;
                if (leftCurve.GetEleBeiPos(line2_2.p1, line2_2.p2, ref leftEnd, ref point2P, 1E-08) < 0) return false;
                if (rightCurve.GetEleBeiPos(line2.p1, line2.p2, ref rightStart, ref point2P, 1E-08) < 0) return false;
                if (rightCurve.GetEleBeiPos(line2_2.p1, line2_2.p2, ref rightEnd, ref point2P, 1E-08) < 0) return false;
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }
        

        /// <summary>
        /// Samples a rail curve between start and end, lays the points at mLevelZ, and sweeps a
        /// handrail or foot rail cross-section along them into solids raised to the rail height.
        /// </summary>
        internal SolidCollList CreateRailSolids(double start, double end, StairCurve curve, HandrailProperties props, bool isHandrail)
        {
            try
            {
                BaseStairProperties baseStairProp = this.mParentStair.mProps;
                Vector2List vector2s = new Vector2List();
                Vector2 vector = null;
                // Points are collected until GetPointEqualInterval returns false. At least one is
                // needed, because the first and last points are read below.
                for (int i = 0; curve.GetPointEqualInterval(i, start, end, ref vector); i++)
                {
                    int num = vector2s.Add(vector);
                }
                Vector3List vector3s = new Vector3List();
                IVector2Enumerator ivector2 = vector2s.GetEnumerator();
                try
                {
                    while (ivector2.MoveNext())
                    {
                        Vector2 current = ivector2.Current;
                        int num1 = vector3s.Add(new Vector3(current.x, current.y, this.mLevelZ));
                    }
                }
                finally
                {
                    IDisposable ivector21 = ivector2 as IDisposable;
                    if (ivector21 != null)
                    {
                        ivector21.Dispose();
                    }
                }
                SolidCollList solids = new SolidCollList();
                NcTree ncTree = new NcTree();

                Vector2 point2P = null;
                eRailform erailform = eRailform.None;
                double hPos = 0;

                // The handrail axis sits half a thickness below HandrailHeight, and the foot rail
                // axis half a thickness above FoodrailHeight. Example: height 0.9 and thickness
                // 0.04 give 0.88 for a handrail.
                if (isHandrail)
                {
                    point2P = new Vector2(props.HandrailWidth, props.HandrailThickness);
                    erailform = props.Handrailform;
                    hPos = props.HandrailHeight - props.HandrailThickness * 0.5;
                }
                else
                {
                    point2P = new Vector2(props.FoodrailWidth, props.FoodrailThickness);
                    erailform = props.Foodrailform;
                    hPos = props.FoodrailHeight + props.FoodrailThickness * 0.5;
                }

                Poly2 poly2 = StaircaseBase.CreatePolyCross(erailform, point2P);
                Vector3 item = vector3s[0];
                Vector3 item1 = vector3s[vector3s.Count - 1];
                // The ray runs in plan from the first sampled point toward the last, with the
                // un-normalized difference as its direction.
                RayXYZ rayXYZ = new RayXYZ(item.x, item.y, item1.x - item.x, item1.y - item.y);

                // Both rail kinds use the staircase's handrail material.
                NcNode ncBeamNode = ncTree.Root.CreateBeamNode(true, A.PP.L(52073), rayXYZ, vector3s, poly2, baseStairProp.mMatHandrailID);
                SolidObjCollection solidObjects = ncTree.CreateSolids(null);
                if (solidObjects != null)
                {
                    IEnumerator enumerator = solidObjects.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            Solid mCySolid = ((SolidObj)enumerator.Current).mCySolid;
                            // Each solid is raised by the rail height offset after creation.
                            mCySolid.Translate(0, 0, hPos);
                            int num3 = solids.Add(mCySolid);
                        }
                    }
                    finally
                    {
                        IDisposable disposable = enumerator as IDisposable;
                        if (disposable != null)
                        {
                            disposable.Dispose();
                        }
                    }

                }
                return solids;
            }
            catch
            {
                // Any exception is replaced by a BaseArgumentException with a localized message,
                // so the original exception is not passed on.
                throw new BaseArgumentException(ResourceHelper.GetString("__METHOD__Error_creating_railing"));
            }
        }


    }
}
