/*
 * Computes an area from 3D polygons and builds a readable formula string showing how that area is
 * made up of rectangles, trapezoids and triangles. Each constructor copies the input polygons.
 * When asked to dissect, it splits every polygon into those shapes, tessellates any leftover
 * general polygons, and tags each shape with its own formula text through CreateFormulas.
 * SetFormulas then walks the stored dissection results in order and joins their shape terms with
 * the configured operator symbols, wrapping terms in per-polygon and overall factors. The Area
 * property is recomputed from the copied polygons and their AreaPolyInfo tags on every read,
 * independently of the dissection.
 */
namespace Brivelin.CyCore.Quantities
{
    using System;
    using System.Text;

    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.PrilaZo;
    using Brivelin.MeltaBex;

    /// <summary>
    /// Represents the result of an area calulation.
    /// </summary>
    public class AreaResult
    {
        /// <summary>
        /// The polygons.
        /// </summary>
        private readonly Poly3ExList polygons;

        /// <summary>
        /// The formula string.
        /// </summary>
        private string formula;

        /// <summary>
        /// The dissection results.
        /// </summary>
        private readonly DissectionResult3List dissectionResult;

        /// <summary>
        /// The overall factor.
        /// </summary>
        private readonly double overallFactor;

        #region ctor/dtor

        /// <summary>
        /// Initializes a new instance of the <see cref="AreaResult"/> class.
        /// </summary>
        /// <param name="polygon">Polygon to build root for.</param>
        /// <param name="dissect">Flag to indicate wether to dissect the polygons.</param>
        public AreaResult(Poly3Ex polygon, bool dissect)
            : this(polygon, dissect, 1.0)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AreaResult"/> class.
        /// </summary>
        /// <param name="polygon">Polygon to build root for.</param>
        /// <param name="dissect">Flag to indicate wether to dissect the polygons.</param>
        /// <param name="overallFactor">The overall factor.</param>
        public AreaResult(Poly3Ex polygon, bool dissect, double overallFactor)
        {
            // The list holds a clone of the polygon rather than the caller's instance, and Area is
            // later computed from that clone.
            this.polygons = new Poly3ExList(1);
            this.polygons.Add(polygon.Clone() as Poly3Ex);

            // The overall factor scales both the computed Area and the whole formula; the shorter
            // overloads pass 1.0.
            this.overallFactor = overallFactor;

            if (dissect)
            {
                // The dissection runs on the passed polygon, not on the stored clone; Dissect
                // copies the polygon's Tag onto the result so SetFormulas can find the
                // AreaPolyInfo there.
                DissectionResult3 result = Dissect(polygon);

                // A single-polygon result always has exactly one dissection entry, at index 0.
                this.dissectionResult = new DissectionResult3List(1);
                this.dissectionResult.Add(result);
            }
            else
            {
                // Without dissection the list stays null, and SetFormulas indexes it without a
                // null check, so only results built with dissect set to true can get a formula.
                this.dissectionResult = null;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AreaResult"/> class.
        /// </summary>
        /// <param name="polygons">Polygons to build a single root for.</param>
        /// <param name="dissect">Flag to indicate wether to dissect the polygons.</param>
        public AreaResult(Poly3ExList polygons, bool dissect)
            : this(polygons, dissect, 1.0)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AreaResult"/> class.
        /// </summary>
        /// <param name="polygons">Polygons to build a single root for.</param>
        /// <param name="dissect">Flag to indicate wether to dissect the polygons.</param>
        /// <param name="overallFactor">The overall factor.</param>
        public AreaResult(Poly3ExList polygons, bool dissect, double overallFactor)
        {
            if (polygons != null)
            {
                // The copy, not the caller's list, backs Polygons, Area and the dissection loop
                // below.
                this.polygons = polygons.Copy();
            }
            else
            {
                // A null list yields an empty polygon list, which gives an Area of 0 and, if
                // dissected, an empty dissection list and an empty formula body.
                this.polygons = new Poly3ExList();
            }

            this.overallFactor = overallFactor;

            if (dissect)
            {
                // Results are added in the same order as the polygons, so dissectionResult[i]
                // belongs to polygons[i].
                this.dissectionResult = new DissectionResult3List(this.polygons.Count);

                foreach (Poly3Ex polygon in this.polygons)
                {
                    DissectionResult3 result = Dissect(polygon);

                    this.dissectionResult.Add(result);
                }
            }
            else
            {
                this.dissectionResult = null;
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// The polygons.
        /// </summary>
        public Poly3ExList Polygons
        {
            get
            {
                return this.polygons;
            }
        }

        /// <summary>
        /// The area (sum of all polygons).
        /// </summary>
        public double Area
        {
            get
            {
                // Nothing is cached; each read sums the current polygons and tags again.
                return this.CalculateArea();
            }
        }

        /// <summary>
        /// The formula string.
        /// </summary>
        public string Formula
        {
            get
            {
                // Null until SetFormulas runs; after an early return inside SetFormulas it is the
                // empty string.
                return this.formula;
            }
        }

        /// <summary>
        /// The overall factor.
        /// </summary>
        public double OverallContributionFactor
        {
            get
            {
                // The same factor that CalculateArea multiplies into the sum and SetFormulas
                // writes as the outer prefix.
                return this.overallFactor;
            }
        }

        /// <summary>
        /// Gets the dissection results.
        /// </summary>
        public DissectionResult3List DissectionResult
        {
            get
            {
                // Null when the object was built with dissect set to false.
                return this.dissectionResult;
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Sets the formulas based on the given formula creator settings.
        /// </summary>
        /// <param name="creatorSettings">Settings.</param>
        internal void SetFormulas(FormulaCreatorSettings creatorSettings)
        {
            // Reset first so every early return below leaves an empty formula instead of an
            // earlier one.
            this.formula = string.Empty;

            // The unit is cloned so SetPresentationDescription acts on the clone rather than on
            // the entry returned from GlobalConfig.Units.
            Unit uMeter = (GlobalConfig.Units[(int)UnitType.Length].Clone()) as Unit;
            // If the configured entry is not a Unit, the formula stays empty.
            if (uMeter == null)
            {
                return;
            }

            uMeter.SetPresentationDescription(0);

            Unit uSquareMeter = (GlobalConfig.Units[(int)UnitType.Area].Clone()) as Unit;
            if (uSquareMeter == null)
            {
                return;
            }

            // Lengths use presentation description 0 and the area unit uses 1; the area unit is
            // only used for the sine-form triangle term.
            uSquareMeter.SetPresentationDescription(1);
            
            StringBuilder info = new StringBuilder();

            // create new function
            // Achtung: Dreiecke immer erst zum Schluß... (wegen '+' Zusammenfassung)

            if (Util.NearZero(this.overallFactor))
            {
                // A near-zero overall factor contributes nothing, so the formula is left empty.
                return;
            }

            // A factor other than 1 opens an outer prefix "factor Multiply (", closed at the end
            // of the method; the "0.#" format keeps at most one decimal, so 2.5 shows as 2.5 and
            // 0.333 as 0.3.
            if (Util.NearEqual(this.overallFactor, 1.0) == false)
            {
                info.AppendFormat(
                    "{0}{1}(",
                    this.overallFactor.ToString("0.#"),
                    creatorSettings.Multiply);
            }

            // These remember the buffer length just before and just after the latest
            // between-polygon separator; they stay -1 with fewer than two dissections, which
            // disables the trim after the loop.
            int lengthBeforeAdd = -1;
            int lengthAfterAdd = -1;
            // Per dissection, in polygon order, the loop writes an optional factor prefix, the
            // rectangle terms, trapezoid terms and triangle terms, an optional closing bracket,
            // and a separator unless the dissection is the last.
            for (int i = 0; i < this.dissectionResult.Count; i++)
            {
                DissectionResult3 dissection = this.dissectionResult[i];

                // A dissection without an AreaPolyInfo tag is written as if its factor were 1,
                // matching how CalculateArea treats an untagged polygon.
                AreaPolyInfo areaPolyInfo = dissection.Tag as AreaPolyInfo;

                if (areaPolyInfo != null)
                {
                    // Polygons with a zero factor are skipped entirely, including the trailing
                    // separator. A dangling Add left by them is removed after the loop.
                    if (Util.NearZero(areaPolyInfo.ContributionFactor))
                    {
                        continue;
                    }

                    // Same prefix shape as the overall factor, scoped to this polygon's terms and
                    // closed after its triangles.
                    if (Util.NearEqual(areaPolyInfo.ContributionFactor, 1.0) == false)
                    {
                        info.AppendFormat(
                            "{0}{1}(",
                            areaPolyInfo.ContributionFactor.ToString("0.#"),
                            creatorSettings.Multiply);
                    }
                }

                if (dissection.Rectangles != null)
                {
                    if (dissection.Rectangles.Count > 0)
                    {
                        for (int j = 0; j < dissection.Rectangles.Count; j++)
                        {
                            // Each rectangle becomes "(width Multiply height)", with both lengths
                            // formatted by the cloned length unit.
                            info.AppendFormat(
                                "({0}{1}{2})",
                                uMeter.FormatValue(dissection.Rectangles[j].Width, false),
                                creatorSettings.Multiply,
                                uMeter.FormatValue(dissection.Rectangles[j].Height, false));

                            // A separator follows unless this is the polygon's final term;
                            // trapezoids and triangles count as later terms. Two rectangles and
                            // one triangle give rectangle Add rectangle Add triangle.
                            if (j < dissection.Rectangles.Count - 1 ||
                                dissection.Trapezoids.Count > 0 || dissection.Triangles.Count > 0)
                            {
                                info.AppendFormat("{0}", creatorSettings.Add);
                            }
                        }
                    }
                }

                if (dissection.Trapezoids != null)
                {
                    if (dissection.Trapezoids.Count > 0)
                    {
                        for (int j = 0; j < dissection.Trapezoids.Count; j++)
                        {
                            // The two parallel sides of the trapezoid. The height is the distance
                            // from the first side to the second side's start point, giving "(Half
                            // Multiply (a Add b) Multiply h)".
                            Line3 edge1 = dissection.Trapezoids[j].GetParallelEdge(true);
                            Line3 edge2 = dissection.Trapezoids[j].GetParallelEdge(false);
                            double height = edge1.GetDistanceTo(edge2.p1);

                            info.AppendFormat(
                                "({0}{1}({2}{3}{4}){1}{5})",
                                creatorSettings.Half,
                                creatorSettings.Multiply,
                                uMeter.FormatValue(edge1.Length, false),
                                creatorSettings.Add,
                                uMeter.FormatValue(edge2.Length, false),
                                uMeter.FormatValue(height, false)
                                );

                            // Only triangles can follow trapezoids, so the last trapezoid gets a
                            // separator exactly when triangles exist.
                            if (j < dissection.Trapezoids.Count - 1 ||
                                dissection.Triangles.Count > 0)
                            {
                                info.AppendFormat("{0}", creatorSettings.Add);
                            }
                        }
                    }
                }

                if (dissection.Triangles != null)
                {
                    if (dissection.Triangles.Count > 0)
                    {
                        for (int j = 0; j < dissection.Triangles.Count; j++)
                        {
                            // Index 0 selects the general form around p1 with a sine term; 1, 2
                            // and 3 use p1, p2 or p3 as the corner whose two adjacent edge lengths
                            // are multiplied without a sine.
                            int idx = dissection.Triangles[j].GetRightAnglePointIndex();

                            if (idx == 0)
                            {
                                Vector3 vec1 = dissection.Triangles[j].p2 - dissection.Triangles[j].p1;
                                Vector3 vec2 = dissection.Triangles[j].p3 - dissection.Triangles[j].p1;
                                // The term reads half times the two edge lengths from p1 times Sin
                                // of the angle between them; edges 3 and 4 with an angle whose
                                // sine is 0.5 stand for an area of 3.
                                double angle = vec1.GetAngleTo(vec2);

                                info.AppendFormat(
                                    "({0}{1}({2}{1}{3}){1}{4}({5}))",
                                    creatorSettings.Half,
                                    creatorSettings.Multiply,
                                    uMeter.FormatValue(vec1.Length, false),
                                    uMeter.FormatValue(vec2.Length, false),
                                    creatorSettings.Sin,
                                    uSquareMeter.FormatValue(angle, false)
                                    );
                            }
                            else
                            {
                                switch (idx)
                                {
                                    case 1:
                                    // Any index other than 0, 2 or 3 also lands here and uses p1
                                    // as the corner.
                                    default:
                                        {
                                            // b-a, c-a, angle a
                                            Vector3 vec1 = dissection.Triangles[j].p2 - dissection.Triangles[j].p1;
                                            Vector3 vec2 = dissection.Triangles[j].p3 - dissection.Triangles[j].p1;

                                            info.AppendFormat(
                                                "({0}{1}({2}{1}{3}))",
                                                creatorSettings.Half,
                                                creatorSettings.Multiply,
                                                uMeter.FormatValue(vec1.Length, false),
                                                uMeter.FormatValue(vec2.Length, false)
                                                );
                                            break;
                                        }

                                    case 2:
                                        {
                                            // a-b, c-b, angle b
                                            Vector3 vec1 = dissection.Triangles[j].p1 - dissection.Triangles[j].p2;
                                            Vector3 vec2 = dissection.Triangles[j].p3 - dissection.Triangles[j].p2;

                                            info.AppendFormat(
                                                "({0}{1}({2}{1}{3}))",
                                                creatorSettings.Half,
                                                creatorSettings.Multiply,
                                                uMeter.FormatValue(vec1.Length, false),
                                                uMeter.FormatValue(vec2.Length, false)
                                                );
                                            break;
                                        }

                                    case 3:
                                        {
                                            // a-c, b-c, angle c
                                            Vector3 vec1 = dissection.Triangles[j].p1 - dissection.Triangles[j].p3;
                                            Vector3 vec2 = dissection.Triangles[j].p2 - dissection.Triangles[j].p3;

                                            info.AppendFormat(
                                                "({0}{1}({2}{1}{3}))",
                                                creatorSettings.Half,
                                                creatorSettings.Multiply,
                                                uMeter.FormatValue(vec1.Length, false),
                                                uMeter.FormatValue(vec2.Length, false)
                                                );
                                            break;
                                        }
                                }                         
                            }

                            // No separator after the last triangle, because triangles are the
                            // final term group of each polygon.
                            if (j < dissection.Triangles.Count - 1)
                            {
                                info.AppendFormat("{0}", creatorSettings.Add);
                            }
                        }
                    }
                }

                // Closes the bracket opened by this polygon's factor prefix; zero-factor polygons
                // never get here because the loop skipped them above.
                if (areaPolyInfo != null)
                {
                    if (Util.NearEqual(areaPolyInfo.ContributionFactor, 1.0) == false)
                    {
                        info.Append(")");
                    }
                }

                if (i < this.dissectionResult.Count - 1)
                {
                    // The positions around this separator are recorded so it can be removed if no
                    // later polygon writes anything.
                    lengthBeforeAdd = info.Length;
                    info.AppendFormat("{0}", creatorSettings.Add);
                    lengthAfterAdd = info.Length;
                }
            }

            // The buffer not having grown since the last between-polygon Add means every later
            // polygon was skipped for a zero factor. With three polygons where only the third has
            // factor 0, the Add after the second is the last text written, so the length is cut
            // back to lengthBeforeAdd.
            if (lengthAfterAdd >= 0 && lengthAfterAdd == info.Length)
            {
                info.Length = lengthBeforeAdd;
            }

            // Closes the bracket opened for an overall factor other than 1.
            if (Util.NearEqual(this.overallFactor, 1.0) == false)
            {
                info.Append(")");
            }

            // The result is the single formula over all polygons; the per-shape texts live
            // separately in the shapes' AreaResultEntityInfo tags.
            this.formula = info.ToString();
        }

        /// <summary>
        /// Calculates the area (sum of all polygons).
        /// </summary>
        /// <returns>The value for the area.</returns>
        private double CalculateArea()
        {
            // define return value
            double retVal = 0.0;

            if (this.polygons == null)
            {
                return retVal;
            }

            // Each polygon adds its area times its AreaPolyInfo factor, or its plain area when it
            // has none, and the sum is then scaled by the overall factor. Areas 10 with factor 0.5
            // and 4 untagged, with overall factor 2, give (5 + 4) times 2 = 18.
            foreach (Poly3Ex polygon in this.polygons)
            {
                AreaPolyInfo polyInfo = polygon.Tag as AreaPolyInfo;
                
                if (polyInfo != null)
                {
                    retVal += polyInfo.ContributionFactor * polygon.Area;
                }
                else
                {
                    retVal += polygon.Area;
                }
            }

            return retVal * this.overallFactor;
        }

        /// <summary>
        /// Dissects the specified polygon.
        /// </summary>
        /// <param name="polygon">The polygon.</param>
        /// <returns>Newly created DissectionResult3 object.</returns>
        private static DissectionResult3 Dissect(Poly3Ex polygon)
        {
            // The polygon's own dissection may leave general polygons besides rectangles,
            // trapezoids and triangles; those are reduced below.
            DissectionResult3 dissection = polygon.Dissect();

            // ensure polygons are also tesselated...
            if (dissection.Polygons != null)
            {
                foreach (Poly3 p3 in dissection.Polygons)
                {
                    // Each leftover general polygon is tessellated; rectangles extracted from the
                    // resulting triangles are added as rectangles, and the triangle list is then
                    // added as triangles.
                    Triangle3List triangles = Tesselator.Tesselate(p3);

                    if (triangles != null)
                    {
                        // extract rectangles first...

                        Rect3List rects = triangles.ExtractRectangles();

                        if (rects != null)
                        {
                            if (rects.Count > 0)
                            {
                                dissection.Rectangles.AddRange(rects);
                            }
                        }

                        if (triangles.Count > 0)
                        {
                            dissection.Triangles.AddRange(triangles);
                        }
                    }
                }

                // Cleared so the dissection holds only rectangles, trapezoids and triangles, the
                // three shape kinds that SetFormulas and CreateFormulas can write.
                dissection.Polygons.Clear();
            }

            // copy tag...
            dissection.Tag = polygon.Tag;

            // create representing formulas...
            AreaResult.CreateFormulas(dissection);

            return dissection;
        }

        /// <summary>
        /// Creates formula based upon the dissection result.
        /// </summary>
        /// <param name="dissection">The dissection result.</param>
        private static void CreateFormulas(DissectionResult3 dissection)
        {
            // This reads the shared settings from FormulaCreator rather than a parameter.
            // FormulaCreator.CreateAreaResult passes that same shared object to SetFormulas, so
            // the shape tags and the full formula use the same symbols.
            FormulaCreatorSettings fcSettings = FormulaCreator.Settings;

            // Units are prepared as in SetFormulas; if either is missing, no shape gets a new tag.
            Unit uMeter = (GlobalConfig.Units[(int)UnitType.Length].Clone()) as Unit;
            if (uMeter == null)
            {
                return;
            }

            uMeter.SetPresentationDescription(0);

            Unit uSquareMeter = (GlobalConfig.Units[(int)UnitType.Area].Clone()) as Unit;
            if (uSquareMeter == null)
            {
                return;
            }

            uSquareMeter.SetPresentationDescription(1);
            
            if (dissection.Rectangles != null)
            {
                if (dissection.Rectangles.Count > 0)
                {
                    for (int i = 0; i < dissection.Rectangles.Count; i++)
                    {
                        // The rectangle tag ends without a line break, unlike the trapezoid and
                        // triangle tags below.
                        dissection.Rectangles[i].Tag = new AreaResultEntityInfo(string.Format("({0}{1}{2})",
                            uMeter.FormatValue(dissection.Rectangles[i].Width, false),
                            fcSettings.Multiply,
                            uMeter.FormatValue(dissection.Rectangles[i].Height, false)
                            )
                        );
                    }
                }
            }

            if (dissection.Trapezoids != null)
            {
                if (dissection.Trapezoids.Count > 0)
                {
                    for (int i = 0; i < dissection.Trapezoids.Count; i++)
                    {
                        // Same parallel-side and height construction as in SetFormulas, with
                        // Environment.NewLine appended to the tag text.
                        Line3 edge1 = dissection.Trapezoids[i].GetParallelEdge(true);
                        Line3 edge2 = dissection.Trapezoids[i].GetParallelEdge(false);
                        double height = edge1.GetDistanceTo(edge2.p1);

                        dissection.Trapezoids[i].Tag = new AreaResultEntityInfo(string.Format(
                            "({0}{1}({2}{3}{4}){1}{5}){6}",
                            fcSettings.Half,
                            fcSettings.Multiply,
                            uMeter.FormatValue(edge1.Length, false),
                            fcSettings.Add,
                            uMeter.FormatValue(edge2.Length, false),
                            uMeter.FormatValue(height, false),
                            Environment.NewLine
                            )
                        );
                    }
                }
            }

            if (dissection.Triangles != null)
            {
                if (dissection.Triangles.Count > 0)
                {
                    for (int i = 0; i < dissection.Triangles.Count; i++)
                    {
                        // Index handling matches SetFormulas: 0 gives the sine form around p1, and
                        // 2 and 3 use p2 and p3 as the corner, while any other value uses p1.
                        int idx = dissection.Triangles[i].GetRightAnglePointIndex();

                        if (idx == 0)
                        {
                            Vector3 vec1 = dissection.Triangles[i].p2 - dissection.Triangles[i].p1;
                            Vector3 vec2 = dissection.Triangles[i].p3 - dissection.Triangles[i].p1;
                            double angle = vec1.GetAngleTo(vec2);

                            dissection.Triangles[i].Tag = new AreaResultEntityInfo(string.Format(
                                "({0}{1}({2}{1}{3}){1}{4}({5})){6}",
                                fcSettings.Half,
                                fcSettings.Multiply,
                                uMeter.FormatValue(vec1.Length, false),
                                uMeter.FormatValue(vec2.Length, false),
                                fcSettings.Sin,
                                uSquareMeter.FormatValue(angle, false),
                                Environment.NewLine
                           ));
                        }
                        else
                        {
                            switch (idx)
                            {
                                case 1:
                                default:
                                    {
                                        // b-a, c-a, angle a
                                        Vector3 vec1 = dissection.Triangles[i].p2 - dissection.Triangles[i].p1;
                                        Vector3 vec2 = dissection.Triangles[i].p3 - dissection.Triangles[i].p1;

                                        dissection.Triangles[i].Tag = new AreaResultEntityInfo(string.Format(
                                            "({0}{1}({2}{1}{3})){4}",
                                            fcSettings.Half,
                                            fcSettings.Multiply,
                                            uMeter.FormatValue(vec1.Length, false),
                                            uMeter.FormatValue(vec2.Length, false),
                                            Environment.NewLine
                                       ));
                                        break;
                                    }

                                case 2:
                                    {
                                        // a-b, c-b, angle b
                                        Vector3 vec1 = dissection.Triangles[i].p1 - dissection.Triangles[i].p2;
                                        Vector3 vec2 = dissection.Triangles[i].p3 - dissection.Triangles[i].p2;

                                        dissection.Triangles[i].Tag = new AreaResultEntityInfo(string.Format(
                                            "({0}{1}({2}{1}{3})){4}",
                                            fcSettings.Half,
                                            fcSettings.Multiply,
                                            uMeter.FormatValue(vec1.Length, false),
                                            uMeter.FormatValue(vec2.Length, false),
                                            Environment.NewLine
                                       ));
                                        break;
                                    }

                                case 3:
                                    {
                                        // a-c, b-c, angle c
                                        Vector3 vec1 = dissection.Triangles[i].p1 - dissection.Triangles[i].p3;
                                        Vector3 vec2 = dissection.Triangles[i].p2 - dissection.Triangles[i].p3;

                                        dissection.Triangles[i].Tag = new AreaResultEntityInfo(string.Format(
                                            "({0}{1}({2}{1}{3})){4}",
                                            fcSettings.Half,
                                            fcSettings.Multiply,
                                            uMeter.FormatValue(vec1.Length, false),
                                            uMeter.FormatValue(vec2.Length, false),
                                            Environment.NewLine
                                       ));
                                        break;
                                    }
                            }                         
                        }
                    }
                }
            }
        }

        #endregion
    }
}
