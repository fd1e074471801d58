using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using A;

namespace Brivelin.CyAEC.Elements.Stair.StairMath {
    /// <summary>
    /// The stair curve's members under the names its callers of another version use, each the
    /// readable member of the same signature and job.
    /// </summary>
    public partial class StairCurve {
        internal int GetPoint(double dDistance, ref Vector2 pts) { return GetPointsXY(dDistance, ref pts); }
        internal int IntersectLine(Vector2 p1, Vector2 p2, ref double dDist, ref Vector2 px, double dDistTol) { return GetEleBeiPos(p1, p2, ref dDist, ref px, dDistTol); }
        internal int PointXOnLine(Vector2 p1, Vector2 p2, ref double dDist, ref Vector2 px, double dDistTol) { return GetEleBeiPos(p1, p2, ref dDist, ref px, dDistTol); }
        internal void CalcPointsAt(double dStart, double dMove, double dOrientY, bool bTop, ref Vector2 dpos, ref Vector2 dorient, ref int iRows) { jaMoved(dStart, dMove, dOrientY, bTop, ref dpos, ref dorient, ref iRows); }
        internal static double GetRadius(double dR, WalkingLineSegment SC1, WalkingLineSegment SC2) { return GetRadius(dR, dGetAngle(SC1, SC2)); }
        internal static Vector2 IntersectWithLine(Line2 line1, Line2 line2, double parallel) { return IntersectLine(line1, line2, parallel); }
    }
}
