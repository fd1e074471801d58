/*
 * Holds line segments, each made of two 3D points and a colour, and turns them into coloured scene
 * lines attached to a node. The two static toWallNode helpers fill a segment list in a node's
 * coordinate system: one transforms a single line, and the other approximates a circular arc about
 * a chosen axis by short chords. CreateLine turns one stored segment into a line on a given node.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.MeltaBex.Public;
using System.Collections.Generic;
using Brivelin.MeltaBex;
using System.Drawing;
using Brivelin.PrilaZo;

namespace DortaRo.Elements.WallElements
{
    internal class MiterLineSegment
    {
        public Vector3 p1;
        public Vector3 p2;

        /// <summary>
        /// Stored as Color4; the Color constructor converts once at creation.
        /// </summary>
        private Color4 color;


        /// <summary>
        /// Konstruktor
        /// </summary>
        public MiterLineSegment(Vector3 p1, Vector3 p2, Color c)
        {
            this.p1 = p1;
            this.p2 = p2;
            this.color = new Color4(c);
        }

        /// <summary>
        /// Konstruktor
        /// </summary>
        public MiterLineSegment(Vector3 p1, Vector3 p2, Color4 c)
        {
            this.p1 = p1;
            this.p2 = p2;
            this.color = c;
        }

        /// <summary>
        /// Umwandeln in Linie
        /// </summary>
        /// <param name="Wand">Knoten, an den die Linie angehängt wird</param>
        /// <returns>Die erzeugte Linie</returns>
        public ColoredLine3 CreateLine(ISceneNode Wand)
        {
            ColoredLine3 line = new ColoredLine3();
            line.Color = color;
            // End points are set through CopyValuesFrom on the line's existing points rather than
            // by replacing them.
            line.Line.p1.CopyValuesFrom(this.p1);
            line.Line.p2.CopyValuesFrom(this.p2);
            // A finite segment drawn on top of other geometry, parented to the node and registered
            // in its Lines3D list.
            line.Endless = false;
            line.StayOnTop = true;
            line.ParentNode = Wand;
            int index = Wand.Lines3D.Add(line);
            return line;
        }

        #region übernommen aus WallMiterlines
        #region areaLines

        /// <summary>
        /// Fügt eine transformierte Linie hinzu
        /// </summary>
        /// <param name="miterLines">Die Linie</param>
        /// <param name="color">Farbe</param>
        /// <param name="matrix">Global nach Local</param>
        internal static void toWallNode(Line3 miterLines, Color color, Matrix34 matrix, List<MiterLineSegment> toWall)
        {
            Color4 color2 = new Color4(color);

            // Lines shorter than 1e-4 are dropped before transformation, so zero-length input adds
            // nothing.
            if (miterLines.Length < 1.0e-4)
            {
                return;
            }

            toWall.Add(new MiterLineSegment(matrix.MultPoint(miterLines.p1), matrix.MultPoint(miterLines.p2), color2));
        }

        internal static void toWallNode(char axis, double angle, double dist, Color color, Matrix34 matrix, List<MiterLineSegment> toWall)
        {
            Color4 color2 = new Color4(color);

            // Angles beyond one full turn lose whole turns but keep their sign: n is |angle| / 2π
            // truncated, so 7.0 rad gives n = 1 and about 0.717 rad; exactly ±2π is left
            // unchanged.
            if (Util.Abs(angle) > 2.0 * Math.PI)
            {
                int n = (int)(0.5 * Util.Abs(angle) / Math.PI);
                angle = (Util.Abs(angle) - n * Math.PI * 2.0) * Math.Sign(angle);
            }

            // The arc is split into equal steps under 10 degrees: for 0.5 rad, 0.5 / 0.1745 ≈
            // 2.86, so number = 3 and each step is about 0.1667 rad.
            double stepAngle = 0.17453292519943295; // 10 Grad, maximaler Winkel
            int number = (int)(Util.Abs(angle) / stepAngle) + 1;
            double a = angle / number;

            double aa = a;

            // Since each step is at least 1 degree whenever the whole angle is, only angles of 1
            // degree or less are skipped; 0.015 rad gives one step of 0.015 and no segment.
            if (Util.Abs(a) > 0.017453292519943295) // 1 Grad
            {

                Vector3 pnt1 = null;

                // At angle zero the start point lies at distance dist on local Y for the X axis,
                // and on local X for the Y and Z axes.
                switch (axis)
                {
                    case 'X':
                        pnt1 = new Vector3(matrix.MultPoint(new Vector3(0.0, dist, 0.0)));
                        break;
                    case 'Y':
                        pnt1 = new Vector3(matrix.MultPoint(new Vector3(dist, 0.0, 0.0)));
                        break;
                    case 'Z':
                        pnt1 = new Vector3(matrix.MultPoint(new Vector3(dist, 0.0, 0.0)));
                        break;
                }

                Vector3 pnt2 = null;

                // Each pass places the next point at the accumulated angle aa, transforms it and
                // adds a chord from the previous point; after the last pass aa equals the whole
                // angle.
                for (int i = 0; i < number; i++)
                {
                    switch (axis)
                    {
                        case 'X':
                            // Points lie on a circle of radius dist in the plane normal to the
                            // axis; the X and Z formulas use −aa, the Y formula +aa.
                            pnt2 = matrix.MultPoint(new Vector3(0.0, dist * Util.Cos(-aa), dist * Util.Sin(-aa)));
                            break;
                        case 'Y':
                            pnt2 = matrix.MultPoint(new Vector3(dist * Util.Cos(aa), 0.0, dist * Util.Sin(aa)));
                            break;
                        case 'Z':
                            pnt2 = matrix.MultPoint(new Vector3(dist * Util.Cos(-aa), dist * Util.Sin(-aa), 0.0));
                            break;
                    }

                    toWall.Add(new MiterLineSegment(pnt1, pnt2, color2));

                    // The chord's end becomes the next chord's start, so the chords form one
                    // connected polyline.
                    pnt1 = pnt2;
                    aa += a;
                }
            }
        }
        #endregion //areaLines
        #endregion
    }
}
