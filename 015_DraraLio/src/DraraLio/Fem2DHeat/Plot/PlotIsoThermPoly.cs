/*
 * Holds one isotherm as an ordered polyline of HeatNodes and draws it through PlotManager. The
 * node list is serialized under "pbl" and stays empty after deserialization until Unlock moves the
 * stored items in. FindSegment looks for a nearly straight stretch longer than a given length.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using DraraLio.Fem2DHeat.Plot;

namespace DraraLio.Fem2DHeat.Plot {
  [Serializable]
  public class PlotIsoThermPoly : IPlotListElement {
    public PlotList<HeatNode> nodes = new PlotList<HeatNode>();

    public object tag;

    public PlotIsoThermPoly() { }

    #region ser
    protected PlotIsoThermPoly(SerializationInfo info, StreamingContext context) {
      nodes = (PlotList<HeatNode>)info.GetValue("pbl", typeof(PlotList<HeatNode>));
    }

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
      info.AddValue("pbl", nodes);
    }
    #endregion

    #region Draw

    public void DrawPoly(PlotManager pm, PlotElementList pl, Color col, Single penWidth) {
      try {
        // Fewer than two points cannot form a line. Any exception during drawing is swallowed, so
        // a failure draws nothing and gives no notice.
        if (nodes.Count < 2) { return; }

        Color color;
        // An empty Color makes the stroke color come from the first node's temperature, scaled by
        // the list's minT and scaleT.
        if (col.IsEmpty) {
          float f = (nodes[0].temperature - pl.minT) * pl.scaleT;
          float fR = PlotManager.GetColor(PlotManager.eColor.R, (int)f);
          float fG = PlotManager.GetColor(PlotManager.eColor.G, (int)f);
          float fB = PlotManager.GetColor(PlotManager.eColor.B, (int)f);
          int iR = (int)(255 * fR);
          int iG = (int)(255 * fG);
          int iB = (int)(255 * fB);
          color = Color.FromArgb(iR, iG, iB);
        }
        else { color = col; }

        Point[] pts = new Point[nodes.Count];
        for (int i = 0; i < nodes.Count; i++) {
          pts[i] = pm.WCtoDC(nodes[i].coords[0], nodes[i].coords[1]);
        }

        using (Pen pen = new Pen(color, penWidth)) {
          pm.G.DrawLines(pen, pts);
        }
      }
      catch (Exception) { }
    }
    #endregion

    public void Unlock() {
      this.nodes.Unlock();
    }

    /// <summary>найти отрезок, длина которого больше minSegLen</summary>
    /// <param name="start">точка с которой ищем</param>
    /// <param name="minSegLen">минимальная длина отрезка</param>
    /// <param name="node1">точка с которой ищем полилинию</param>
    /// <param name="node2">точка с которой ищем полилинию</param>
    public bool FindSegment(int start, float minSegLen, ref int node1, ref int node2) {
      node1 = node2 = -1;

      // start must leave room for one following node; otherwise there is no segment and the result
      // is false.
      if (start > nodes.Count - 2) { return false; }

      if (nodes[start].GetDistance2DTo(nodes[start + 1]) > minSegLen) {
        node1 = start;
        node2 = start + 1;
        return true;
      }

      // prevNode stays at nodes[start], so each step compares the chord from start to i-1 with the
      // next segment. A unit-vector dot below 0.7 (about 45 degrees) stops the scan, and so does a
      // repeated point, whose zero direction gives a dot of 0. Example with minSegLen 2.5 and
      // points (0,0),(1,0),(2,0.1),(3,0.1): the dots stay near 1, and node 3 is the first at a
      // distance of 2.5 or more, so the result is 0..3.
      HeatNode prevNode = nodes[start];
      for (int i = start + 2; i < nodes.Count; i++) {
        HeatNode fromNode = nodes[i - 1];
        HeatNode toNode = nodes[i];

        HeatNode ortDim = HeatNode.Subtract2D(fromNode, prevNode);
        HeatNode newDim = HeatNode.Subtract2D(toNode, fromNode);
        ortDim.Normalize2D();
        newDim.Normalize2D();

        float ca = HeatNode.Dot2D(ortDim, newDim);
        if (ca < 0.7f) { break; }

        if (prevNode.GetDistance2DTo(toNode) >= minSegLen) {
          node1 = start;
          node2 = i;
          return (Math.Abs(node2 - node1) > 0);
        }
      }
      // When the search from start fails, it restarts one node later, so the recursion depth grows
      // with the number of remaining nodes.
      if (!FindSegment(start + 1, minSegLen, ref node1, ref node2)) {
        return false;
      }

      return (Math.Abs(node2 - node1) > 0);
    }
  }
}
