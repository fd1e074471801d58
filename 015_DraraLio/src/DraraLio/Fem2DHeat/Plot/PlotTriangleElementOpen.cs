/*
 * A triangle element that draws only two of its edges and leaves construction, serialization and
 * all other behaviour to PlotTriangleElement.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Drawing.Drawing2D;
using DraraLio.Fem2DHeat;

namespace DraraLio.Fem2DHeat.Plot {
  [Serializable]
  public class PlotTriangleElementOpen : PlotTriangleElement {
    public PlotTriangleElementOpen(HeatNode n1, HeatNode n2, HeatNode n3, HeatNode nT, int matNum)
      : base(n1, n2, n3, nT, matNum) {
    }

    #region ser

    protected PlotTriangleElementOpen(SerializationInfo info, StreamingContext context)
      : base(info, context) {
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context) {
      base.GetObjectData(info, context);
    }
    #endregion

    #region Draw

    public override void DrawBorder(PlotManager pm, Pen pen) {
      Point[] pts = new Point[3];
      for (int i = 0; i < 3; i++) {
        pts[i] = pm.WCtoDC(nodes[i].coords[0], nodes[i].coords[1]);
      }
      // Edges 0-1 and 1-2 are drawn, but the closing edge 2-0 is left out, so the outline stays
      // open.
      for (int i = 0; i < 2; i++) {
        pm.G.DrawLine(pen, pts[i], pts[i + 1]);
      }
    }

    #endregion
  };
}
