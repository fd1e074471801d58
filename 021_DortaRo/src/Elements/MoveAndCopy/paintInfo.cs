using System.Collections.Generic;
using System.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace DortaRo.Elements.MoveAndCopy
{
    /// <summary>
    /// One coloured construction line of a move/rotate cursor, in world coordinates.
    /// </summary>
    class paintInfo
    {
        Vector3 p1;
        Vector3 p2;
        Color color;

        public paintInfo(Vector3 p1, Vector3 p2, Color color)
        {
            this.p1 = new Vector3(p1);
            this.p2 = new Vector3(p2);
            this.color = color;
        }

        /// <summary>
        /// Adds the line, given in the frame of m, mapped into world coordinates.
        /// </summary>
        public static void PlusEquInv(Line3 line, Color color, Matrix34 m, List<paintInfo> list)
        {
            list.Add(new paintInfo(m.MultPoint(line.p1), m.MultPoint(line.p2), color));
        }

        /// <summary>
        /// Adds an arc of the given radius about the local axis ('X' from local y, 'Z' from local
        /// x) over the angle, as short lines mapped through m.
        /// </summary>
        public static void PlusEquInvAngle(char axis, double angle, double radius, Color color, Matrix34 m, List<paintInfo> list)
        {
            int count = System.Math.Max(1, (int)System.Math.Ceiling(System.Math.Abs(angle) / (System.Math.PI / 36)));
            Vector3 last = ArcPoint(axis, 0, radius);
            for (int i = 1; i <= count; i++)
            {
                Vector3 next = ArcPoint(axis, angle * i / count, radius);
                PlusEquInv(new Line3(last, next), color, m, list);
                last = next;
            }
        }

        static Vector3 ArcPoint(char axis, double angle, double radius)
        {
            double c = radius * System.Math.Cos(angle), s = radius * System.Math.Sin(angle);
            return axis == 'X' ? new Vector3(0, c, s) : new Vector3(c, s, 0);
        }

        /// <summary>
        /// Adds the line to the node's 3D lines, drawn on top.
        /// </summary>
        public void PaintLinesTo3DPrims(ISceneNode node)
        {
            ColoredLine3 cl = new ColoredLine3();
            cl.Color = new Color4(color);
            cl.Line.p1 = p1;
            cl.Line.p2 = p2;
            cl.Endless = false;
            cl.StayOnTop = true;
            cl.ParentNode = node;
            node.Lines3D.Add(cl);
        }
    }
}
