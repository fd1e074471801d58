using System;
using System.Drawing;
using System.Runtime.Serialization;

namespace DraraLio.Fem2DHeat.Plot {
  /// <summary>
  /// A linear triangle of the FEM net with its three corner nodes, filled with one temperature
  /// colour (the mean of its corners). nT carries the heat flow direction in coords and its
  /// magnitude in temperature.
  /// </summary>
  [Serializable]
  public class PlotTriangleElement : PlotElementBase {

    public HeatNode normalTempVector = null;
    public int matNum = -1;

    public PlotTriangleElement(HeatNode n1, HeatNode n2, HeatNode n3, HeatNode nT, int matNum)
      : base(3) {
      nodes[0] = n1;
      nodes[1] = n2;
      nodes[2] = n3;
      normalTempVector = nT;
      this.matNum = matNum;
    }

    #region ser

    protected PlotTriangleElement(SerializationInfo info, StreamingContext context) : base(info, context) {
      normalTempVector = (HeatNode)info.GetValue("nTv", typeof(HeatNode));
      matNum = (int)info.GetValue("mn", typeof(int));
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context) {
      base.GetObjectData(info, context);
      info.AddValue("nTv", normalTempVector);
      info.AddValue("mn", matNum);
    }
    #endregion

    /// <summary>
    /// The centroid of the corners, with their mean temperature.
    /// </summary>
    public HeatNode GetCenter() {
      return new HeatNode(
        (nodes[0].coords[0] + nodes[1].coords[0] + nodes[2].coords[0]) / 3f,
        (nodes[0].coords[1] + nodes[1].coords[1] + nodes[2].coords[1]) / 3f,
        (nodes[0].temperature + nodes[1].temperature + nodes[2].temperature) / 3f);
    }

    /// <summary>
    /// Cut of the level tempHight with the triangle of the corners ele.nodes[0..2] (the
    /// temperature taken as height). Besides the crossings inside the edges, a corner at the level
    /// is a cut point itself. An edge that lies at the level is reported only by the triangle whose
    /// third corner lies above it, so the shared edge of two triangles is not drawn twice. Returns
    /// true when the cut is a segment (two distinct points).
    /// </summary>
    public static bool FemTriangleElementCutInTempHight(PlotElementBase ele, float tempHight, ref HeatNode node1, ref HeatNode node2) {
      HeatNode[] points = new HeatNode[2];
      int count = 0;
      for (int i = 0; i < 3; i++) {
        HeatNode a = ele.nodes[i];
        HeatNode b = ele.nodes[(i + 1) % 3];
        HeatNode c = ele.nodes[(i + 2) % 3];
        bool aOn = Math.Abs(a.temperature - tempHight) < HeatNode.ISO_EPS;
        bool bOn = Math.Abs(b.temperature - tempHight) < HeatNode.ISO_EPS;
        if (aOn && bOn) {
          if (c.temperature > tempHight) {
            node1.CopyCoord(a);
            node1.temperature = tempHight;
            node2.CopyCoord(b);
            node2.temperature = tempHight;
            return true;
          }
          return false;
        }
        HeatNode cut = new HeatNode();
        if (aOn) {
          cut.CopyCoord(a);
          cut.temperature = tempHight;
        }
        else if (!HeatNode.CalcIntersect(a, b, tempHight, ref cut)) {
          continue;
        }
        if (count == 1 && Math.Abs(cut.X - points[0].X) <= HeatNode.ISO_EPS && Math.Abs(cut.Y - points[0].Y) <= HeatNode.ISO_EPS) {
          continue;
        }
        if (count < 2) {
          points[count] = cut;
        }
        count++;
      }
      if (count != 2) {
        return false;
      }
      node1.CopyCoord(points[0]);
      node1.temperature = points[0].temperature;
      node2.CopyCoord(points[1]);
      node2.temperature = points[1].temperature;
      return true;
    }

    public override bool CutInTempHight(float tempHight, ref HeatNode node1, ref HeatNode node2) {
      return FemTriangleElementCutInTempHight(this, tempHight, ref node1, ref node2);
    }

    #region Draw

    public override void DrawBorder(PlotManager pm, Pen pen) {
      Point[] pts = new Point[3];
      for (int i = 0; i < 3; i++) {
        pts[i] = pm.WCtoDC(nodes[i].coords[0], nodes[i].coords[1]);
      }
      pm.G.DrawPolygon(pen, pts);
    }

    /// <summary>
    /// Fills the triangle with the colour of its mean temperature, (mean - minT) * scaleT as the
    /// colour step.
    /// </summary>
    public override void FillHeatColor(PlotManager pm, int flag) {
      Point[] pts = new Point[3];
      for (int i = 0; i < 3; i++) {
        pts[i] = pm.WCtoDC(nodes[i].coords[0], nodes[i].coords[1]);
      }
      float f = (nodes[0].temperature + nodes[1].temperature + nodes[2].temperature) / 3f;
      f = (f - parent.minT) * parent.scaleT;
      int iR = (int)(255 * PlotManager.GetColor(PlotManager.eColor.R, (int)f));
      int iG = (int)(255 * PlotManager.GetColor(PlotManager.eColor.G, (int)f));
      int iB = (int)(255 * PlotManager.GetColor(PlotManager.eColor.B, (int)f));
      using (SolidBrush brush = new SolidBrush(Color.FromArgb(pm.TransparenceFactor, iR, iG, iB))) {
        pm.G.FillPolygon(brush, pts);
      }
    }

    /// <summary>
    /// Draws the flow as a line through the centroid, half its length on each side.
    /// </summary>
    public override void DrawHeatFlow(PlotManager pm, float scale) {
      if (normalTempVector == null) return;
      float dx = normalTempVector.coords[0] * 0.5f * normalTempVector.temperature * scale;
      float dy = normalTempVector.coords[1] * 0.5f * normalTempVector.temperature * scale;
      if (dx * dx + dy * dy < 0.000001f) return;
      HeatNode center = GetCenter();
      pm.G.DrawLine(Pens.Blue, pm.WCtoDC(center.X - dx, center.Y - dy), pm.WCtoDC(center.X + dx, center.Y + dy));
    }
    #endregion
  }
}
