using System;
using System.Text;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;

using UA = A.UA;


namespace Brivelin.CyCore.Quantities
{
    /// <summary>
    /// holds the result of a length calculation
    /// </summary>
    public class LengthResult
    {
        #region private members

        /// <summary>
        /// the original polygon
        /// </summary>
        private Poly3List _polygons = null;

        /// <summary>
        /// the formula result
        /// </summary>
        private string _formula = null;

        #endregion private members


        #region constructors

        /// <summary>
        /// Initializes a new instance of the LengthResult class for one Poly3
        /// </summary>
        /// <param name="polygon">source polygon</param>
        public LengthResult (Poly3 polygon)
        {
            // Holds exactly one polygon; it is a clone, so later changes to the caller's polygon
            // do not change the formula built from this result.
            _polygons = new Poly3List (1);
            int rc = this._polygons.Add ((Poly3) polygon.Clone ());
        }

        /// <summary>
        /// Initializes a new instance of the LengthResult class for a list of Poly3
        /// </summary>
        /// <param name="polygons">a list of Poly3 objects</param>
        public LengthResult (Poly3List polygons)
        {
            // Copies the list, so adding or removing polygons in the caller's list later does not
            // affect this result.
            this._polygons = polygons.Copy ();
        }

        #endregion constructors


        #region public members

        /// <summary>
        /// Get the list of polygons
        /// </summary>
        public Poly3List Polygons
        {
            // Returns the internal list itself, so changes made through this property show up in
            // the next BuildFormula call.
            get { return _polygons; }
        }

        /// <summary>
        /// Get the formula for the length
        /// </summary>
        public string Formula
        {
            // Null until BuildFormula has run; empty when there were no polygons.
            get { return this._formula; }
        }

        #endregion public members


        #region internal members

        /// <summary>
        /// build the formula for this calculation
        /// </summary>
        /// <param name="settings"></param>
        internal void BuildFormula (FormulaCreatorSettings settings)
        {
            // No polygons gives an empty formula, not a null one, so callers can always print it
            // after the build.
            if (this._polygons == null || this._polygons.Count < 1)
            {
                _formula = string.Empty;
                return;
            }

            StringBuilder formula = new StringBuilder ();
            // One Line3 is reused for every edge; GetEdge fills it in place, so no new line is
            // created per edge.
            Line3 line = new Line3 ();
            for (int ii = 0; ii < _polygons.Count; ii++)
            {
                Poly3 polygon = _polygons[ii];
                // Every edge is written as its own term, so a square with sides of 2 m gives four
                // terms joined by three add signs rather than one product.
                for (int jj = 0; jj < polygon.EdgeCount; jj++)
                {
                    polygon.GetEdge (jj, line);

                    formula.AppendFormat (UA.L (30942) /* [0],[1]m */, line.Length);

                    // The add sign goes only between edges of the same polygon, never after its
                    // last edge.
                    if (jj < polygon.EdgeCount - 1)
                    {
                        formula.AppendFormat (UA.L (30439) /* [0] + */, settings.Add);
                    }
                }

                // The polygons are joined by one more add sign, so the whole formula is a single
                // sum of all edge lengths of all polygons.
                if (ii < this._polygons.Count - 1)
                {
                    formula.AppendFormat (UA.L (30439) /* [0] + */, settings.Add);
                }
            }

            _formula = formula.ToString ();
        }

        #endregion internal members
    }


    /// <summary>
    /// the result of a volume calculation
    /// </summary>
    public class VolumeResult
    {
        #region private members

        /// <summary>
        /// the solid
        /// </summary>
        private readonly Solid _solid = null;

        /// <summary>
        /// the formula, how the volume got calculated
        /// </summary>
        private string _formula = null;

        /// <summary>
        /// the list of solids, whether the volume didn't need dissection,
        /// then this should be the 1-element list with the item being the only.
        /// </summary>
        private readonly SolidCollList _result = null;

        #endregion private members


        #region constructors

        /// <summary>
        /// Initializes a new instance of the VolumeResult class
        /// </summary>
        /// <param name="solid">the original solid</param>
        /// <param name="dissect">specifies, whether the solid got dissected or not</param>
        public VolumeResult (Solid solid, bool dissect)
        {
            // The stored solid is a clone, while the dissection below runs on the caller's solid.
            _solid = (Solid) solid.Clone ();

            if (dissect)
            {
                _result = solid.Dissect (FormulaCreator.DissectionSettings);
            }
            else
            {
                // Without dissection the list holds the solid as its only item.
                _result = new SolidCollList (1);
                _result.Add (_solid);
            }
        }

        #endregion constructors


        #region public members

        /// <summary>
        /// the original solid
        /// </summary>
        public Solid Solid
        {
            get { return _solid; }
        }

        /// <summary>
        /// the formula
        /// </summary>
        public string Formula
        {
            get { return this._formula; }
        }

        /// <summary>
        /// the list of solids, whether the volume didn't need dissection,
        /// then this should be the 1-element list with the item being the only.
        /// </summary>
        public SolidCollList Result
        {
            get { return this._result; }
        }

        #endregion public members


        #region internal members

        /// <summary>
        /// build the formula for this calculation
        /// </summary>
        /// <param name="settings"></param>
        internal void BuildFormula (FormulaCreatorSettings settings)
        {
            // Cleared first, so every early return below leaves an empty formula, never the text
            // of an earlier build.
            _formula = string.Empty;

            // the formula is built for the dissected parts

            if (this._result == null || this._result.Count == 0)
            {
                return;
            }

            // Each unit is cloned before its presentation is changed, so the shared entries in
            // GlobalConfig.Units keep their own settings.
            Unit meter = GlobalConfig.Units[1].Clone () as Unit;
            // A missing unit ends the build with an empty formula.
            if (meter == null)
            {
                return;
            }
            meter.SetPresentationDescription (0);

            Unit degreeOrRadian = GlobalConfig.Units[2].Clone () as Unit;
            if (degreeOrRadian == null)
            {
                return;
            }
            degreeOrRadian.SetPresentationDescription (1);

            Unit cubem = GlobalConfig.Units[11].Clone () as Unit;
            if (cubem == null)
            {
                return;
            }
            cubem.SetPresentationDescription (0);

            StringBuilder builder = new StringBuilder ();
            int lengthBeforeAdd = -1;
            for (int ii = 0; ii < this._result.Count; ii++)
            {
                Solid solid = this._result[ii];

                double volume = solid.Volume ();
                // Parts below the threshold are left out of the sum entirely, so they get no term
                // and no add sign of their own.
                if (volume < settings.VolumeThreshold)
                {
                    // skip volumes that don't matter
                    continue;
                }

                // A part with no known shape only adds its volume as a number, so the sum stays
                // complete while a warning is logged.
                if (!solid.IsPrimitve)
                {
                    // this may happen, when we don't know the formula
                    Logging.Log (this, UA.L (30949) /* Quantities */, UA.L (30976) /* can't build dissect formula */, LoggingType.Warning);

                    builder.Append (cubem.FormatValue (volume, false));
                }
                else
                {
                    Poly3ExList polys = solid.FacesPolys ();

                    // The number of faces picks the shape test: 5 for pyramid or cone, 6 for
                    // cylinder, 7 for pyramid frustum, 4 for cone frustum.
                    if (polys.Count == 5)
                    {
                        // this may be a pyramid or a cone
                        Poly3Ex rect = null;
                        Poly3Ex tri1 = null;
                        Poly3Ex other = null;
                        int nTris = 0;
                        foreach (Poly3Ex poly in polys)
                        {
                            // Triangle faces are counted here; the first triangle goes into rect
                            // and the last into tri1, so rect always holds a triangle.
                            if (poly.Contours[0].PointCount == 3)
                            {
                                nTris++;

                                if (rect == null)
                                {
                                    rect = poly;
                                }
                                else
                                {
                                    tri1 = poly;
                                }
                            }
                            else
                            {
                                other = poly;
                            }
                        }

                        // A pyramid needs exactly four triangle sides and one rectangle base, and
                        // the two rectangle sides give the two base lengths.
                        if (other != null && nTris == 4 && other.Contours[0].IsRectangle)
                        {
                            // this is a pyramid
                            double rectLxA = other.Contours[0].Points[0].GetDistanceTo (other.Contours[0].Points[1]);
                            double rectLyB = other.Contours[0].Points[1].GetDistanceTo (other.Contours[0].Points[2]);

                            // A base that is not horizontal only logs a warning, because the
                            // height below comes from the bounding box, which is measured along z.
                            Plane plane = other.Contours[0].GetPolygonPlane ();
                            // normal must be (0/0/1) or (0/0/-1)
                            if (!plane.Normal.NearEqual (Vector3.unitZ))
                            {
                                if (!plane.Normal.NearEqual (Vector3.negativeUnitZ))
                                {
                                    Logging.Log (this, UA.L (30949) /* Quantities */, UA.L (31057) /* the normal for a pyramid base may be not correct */, LoggingType.Warning);
                                }
                            }

                            // The bounding box height is the apex height only when the base is
                            // horizontal.
                            double height = polys.GetBBox ().Height;

                            builder.AppendFormat (
                                UA.L (31172) /* [0][1][2] x [2] x [3] x [4] */,
                                settings.Third,
                                settings.Multiply,
                                meter.FormatValue (rectLxA, false),
                                meter.FormatValue (rectLyB, false),
                                meter.FormatValue (height, false));
                        }
                        else if (rect != null && tri1 != null)
                        {
                            // this may be a cone
                            Vector3 rectCenter = rect.Contours[0].GetCenter ();
                            Vector3 triCenter = tri1.Contours[0].GetCenter ();
                            // The height is the distance between the centers of two triangle
                            // faces; this is used as the height of the shape.
                            double height = rectCenter.GetDistanceTo (triCenter);

                            // right angle to OxOy is not the only possible value,
                            // we must distinguish all 3 cases, of separating the right angle point first ...
                            Triangle3 tri = new Triangle3 (rect.Contours[0]);
                            // The right angle may be at any corner; the two sides meeting there
                            // become the lengths written into the formula.
                            int rightAngleIndex = tri.GetRightAnglePointIndex ();
                            // Index 0 means no right angle was found, so the formula uses both
                            // sides and the sine of the angle between them.
                            if (rightAngleIndex == 0)
                            {
                                // the actual calculation
                                Vector3 tu = tri.p2 - tri.p1;
                                Vector3 tv = tri.p3 - tri.p1;
                                double winkel = tu.GetAngleTo (tv);

                                builder.AppendFormat (
                                    UA.L (31227) /* [1]/[2]/[3][4]/[5] */,
                                    settings.Half,
                                    settings.Multiply,
                                    meter.FormatValue (tu.Length, false),
                                    meter.FormatValue (tv.Length, false),
                                    settings.Sin,
                                    degreeOrRadian.FormatValue (winkel, false),
                                    meter.FormatValue (height, false));
                            }
                            else
                            {
                                // the other two short-sides are the radial

                                // yet we have to avoid crashes,
                                // when there are slight mismatches of the points

                                Vector3 p1p2 = new Vector3 ();
                                Vector3 p1p3 = new Vector3 ();

                                switch (rightAngleIndex)
                                {
                                    case 2:
                                        p1p2 = tri.p1 - tri.p2;
                                        p1p3 = tri.p3 - tri.p2;
                                        break;

                                    case 3:
                                        p1p2 = tri.p1 - tri.p3;
                                        p1p3 = tri.p2 - tri.p3;
                                        break;

                                    // Index 1 and any unknown value use p1 as the corner, so a
                                    // slightly bad result never leaves the vectors unset.
                                    case 1:
                                    default:
                                        p1p2 = tri.p2 - tri.p1;
                                        p1p3 = tri.p3 - tri.p1;
                                        break;
                                }

                                builder.AppendFormat (
                                    UA.L (31172) /* [0][1][2] x [2] x [3] x [4] */,
                                    settings.Half,
                                    settings.Multiply,
                                    meter.FormatValue (p1p2.Length, false),
                                    meter.FormatValue (p1p3.Length, false),
                                    meter.FormatValue (height, false));
                            }
                        }
                        else
                        {
                            // A 5-face part of another shape gives no term, and continue also
                            // skips its add sign.
                            Logging.Log (this, UA.L (30949) /* Quantities */, UA.L (31057) /* the normal for a pyramid base may be not correct */, LoggingType.Warning);
                            continue;
                        }
                    }
                    else if (polys.Count == 6)
                    {
                        // may be a cylinder
                        Poly3Ex first = polys[0];
                        Poly3Ex second = null;

                        // normal probably is (0/0/-1), but we are not sure of this
                        Vector3 normal = first.Contours[0].GetPolygonPlane ().Normal.Inverted ();

                        for (int jj = 1; jj < polys.Count; jj++)
                        {
                            if (polys[jj].GetPolygonPlane ().Normal.NearEqual (normal))
                            {
                                second = polys[jj];
                                break;
                            }
                        }

                        // Without a parallel opposite face no formula can be built, and this part
                        // is left out of the sum.
                        if (second == null)
                        {
                            Logging.Log (this, UA.L (30949) /* Quantities */, UA.L (31308) /* can't build cylinder formula */, LoggingType.Warning);
                            continue;
                        }

                        // The first face's first two sides are taken as its width and height,
                        // which assumes a rectangle ordered point by point.
                        double width = first.Contours[0].Points[0].GetDistanceTo (first.Contours[0].Points[1]);
                        double height = first.Contours[0].Points[1].GetDistanceTo (first.Contours[0].Points[2]);

                        Vector3 firstCenter = first.Contours[0].GetCenter ();
                        Vector3 secondCenter = second.Contours[0].GetCenter ();

                        // The distance between the two face centers gives the depth of the prism.
                        double depth = firstCenter.GetDistanceTo (secondCenter);

                        builder.AppendFormat (
                            UA.L (30574) /* [0] x [1] x [2] x [3] */,
                            meter.FormatValue (width, false),
                            settings.Multiply,
                            meter.FormatValue (height, false),
                            meter.FormatValue (depth, false));
                    }
                    else if (polys.Count == 7)
                    {
                        // this may be a pyramid frustum
                        Poly3Ex upperFace = null;
                        int nTris = 0;
                        foreach (Poly3Ex poly in polys)
                        {
                            // Triangles are counted but can never be chosen as the upper face.
                            if (poly.Contours[0].PointCount == 3)
                            {
                                nTris++;

                                continue;
                            }

                            // If several faces point down, the last one wins.
                            if (poly.Contours[0].GetPolygonPlane ().Normal.NearEqual (Vector3.negativeUnitZ))
                            {
                                upperFace = poly;
                            }
                        }

                        // Only four triangle sides with a rectangular face facing down are taken
                        // as a frustum; anything else is left out and logged.
                        if (upperFace != null && nTris == 4 && upperFace.Contours[0].IsRectangle)
                        {
                            // this is a pyramid frustum
                            double rectLxA = upperFace.Contours[0].Points[0].GetDistanceTo (upperFace.Contours[0].Points[1]);
                            double rectLyB = upperFace.Contours[0].Points[1].GetDistanceTo (upperFace.Contours[0].Points[2]);

                            Plane plane = upperFace.Contours[0].GetPolygonPlane ();
                            // normal must be (0/0/1) or (0/0/-1)
                            if (!plane.Normal.NearEqual (Vector3.unitZ))
                            {
                                if (!plane.Normal.NearEqual (Vector3.negativeUnitZ))
                                {
                                    Logging.Log (this, UA.L (30949) /* Quantities */, UA.L (31403) /* the normal for a pyramid frustum upper face may be not correct */, LoggingType.Warning);
                                }
                            }

                            double height = polys.GetBBox ().Height;

                            builder.AppendFormat (
                                UA.L (31172) /* [0][1][2] x [2] x [3] x [4] */,
                                settings.TwoThird,
                                settings.Multiply,
                                meter.FormatValue (rectLxA, false),
                                meter.FormatValue (rectLyB, false),
                                meter.FormatValue (height, false));
                        }
                        else
                        {
                            // may be a cone frustum ?
                            Logging.Log (this, UA.L (30949) /* Quantities */, UA.L (31403), LoggingType.Warning);
                            // Here continue also skips the add sign, so a part that is left out
                            // leaves no extra plus in the formula.
                            continue;
                        }
                    }
                    else if (polys.Count == 4)
                    {
                        // may be a cone frustum
                        Poly3Ex triPoly = null;
                        int nTris = 0;
                        foreach (Poly3Ex poly in polys)
                        {
                            // Every face is tested, so nTris == 4 means all four faces are
                            // triangles.
                            if (poly.Contours[0].PointCount == 3)
                            {
                                nTris++;
                            }

                            if (poly.Contours[0].GetPolygonPlane ().Normal.NearEqual (Vector3.negativeUnitZ))
                            {
                                triPoly = poly;
                            }
                        }

                        // The triangle facing down is the base, and the bounding box height is the
                        // height of the shape.
                        if (triPoly != null && nTris == 4)
                        {
                            double height = polys.GetBBox ().Height;
                            Triangle3 tri = new Triangle3 (triPoly.Contours[0]);
                            int rightAngleIndex = tri.GetRightAnglePointIndex ();
                            // Index 0 means no right angle, so the base area is written with the
                            // sine of the angle between two sides.
                            if (rightAngleIndex == 0)
                            {
                                Vector3 u = tri.p2 - tri.p1;
                                Vector3 v = tri.p3 - tri.p1;
                                double winkel = u.GetAngleTo (v);

                                builder.AppendFormat (
                                    UA.L (31496) /* [0][1][2][3]/[3]/[4][5]/[6] */,
                                    settings.Third,
                                    settings.Multiply,
                                    settings.Half,
                                    meter.FormatValue (u.Length, false),
                                    meter.FormatValue (v.Length, false),
                                    settings.Sin,
                                    degreeOrRadian.FormatValue (winkel, false),
                                    meter.FormatValue (height, false));
                            }
                            else
                            {
                                Vector3 p1p2 = new Vector3 ();
                                Vector3 p1p3 = new Vector3 ();
                                // Same choice of corner as in the 5-face case, so that a slightly
                                // bad right angle index still gives two sides.
                                switch (rightAngleIndex)
                                {
                                    case 2:
                                        p1p2 = tri.p1 - tri.p2;
                                        p1p3 = tri.p3 - tri.p2;
                                        break;

                                    case 3:
                                        p1p2 = tri.p1 - tri.p3;
                                        p1p3 = tri.p2 - tri.p3;
                                        break;

                                    case 1:
                                    default:
                                        p1p2 = tri.p2 - tri.p1;
                                        p1p3 = tri.p3 - tri.p1;
                                        break;
                                }

                                builder.AppendFormat (
                                    UA.L (31597) /* [0][1][2]/[3]/[4][5]/[6] */,
                                    settings.Third,
                                    settings.Multiply,
                                    settings.Half,
                                    meter.FormatValue (p1p2.Length, false),
                                    meter.FormatValue (p1p3.Length, false),
                                    meter.FormatValue (height, false));
                            }
                        }
                        else
                        {
                            Logging.Log (this, UA.L (30949) /* Quantities */, UA.L (31672) /* can't build cone frustum formula, yet */, LoggingType.Warning);
                            continue;
                        }
                    }
                }

                // Every written part is followed by an add sign; the last one is removed after the
                // loop, so skipped parts leave no plus sign at the end.
                lengthBeforeAdd = builder.Length;
                builder.AppendFormat (UA.L (30439) /* [0] + */, settings.Add);
            }

            // don't add add sign at the end
            if (lengthBeforeAdd >= 0)
            {
                builder.Length = lengthBeforeAdd;
            }

            this._formula = builder.ToString ();
        }

        #endregion internal members
    }
}
