/*
 * Plots a four-node mesh element. DrawBorder outlines it, optionally fills it with a fixed
 * colorArgb, and can shrink it toward its centre. FillHeatColor paints it with a color derived
 * from node temperatures through the parent list's minT and scaleT. normalTempVector and matNum
 * are serialized alongside the base nodes.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;

namespace DraraLio.Fem2DHeat.Plot {
  [Serializable]
  public class PlotRectangleElement : PlotElementBase {

    public HeatNode normalTempVector = null;
    public int matNum = -1;
    /// <summary>
    /// -1 means no fixed fill. The field is not serialized, but its initializer also runs in the
    /// deserialization constructor, so it returns to -1.
    /// </summary>
    public int colorArgb = -1;

    public PlotRectangleElement(HeatNode n1, HeatNode n2, HeatNode n3, HeatNode n4) : base(4) {
      nodes[0] = n1;
      nodes[1] = n2;
      nodes[2] = n3;
      nodes[3] = n4;
      normalTempVector = null;
    }
    public PlotRectangleElement(HeatNode n1, HeatNode n2, HeatNode n3, HeatNode n4, HeatNode nT, int matNum)
      : base(4) {
      nodes[0] = n1;
      nodes[1] = n2;
      nodes[2] = n3;
      nodes[3] = n4;
      normalTempVector = nT;
      this.matNum = matNum;
    }

    #region ser

    protected PlotRectangleElement(SerializationInfo info, StreamingContext context) : base(info, context) {
      normalTempVector = (HeatNode)info.GetValue("nTv", typeof(HeatNode));
      matNum = (int)info.GetValue("mn", typeof(int));
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context) {
      base.GetObjectData(info, context);
      info.AddValue("nTv", normalTempVector);
      info.AddValue("mn", matNum);
    }
    #endregion

    public override void DrawBorder(PlotManager pm, Pen pen) {
      float scale = pm.elementScalFactor;
      // A scale factor below 0.99999 shrinks the outline about the midpoint of diagonal 0-2, in
      // device coordinates. Example: scale 0.9 with centre (100,100) moves (110,100) to (109,100).
      if (scale < (0.99999f)) {
        Point[] pts = new Point[4];
        for (int i = 0; i < 4; i++) {
          pts[i] = pm.WCtoDC(nodes[i].coords[0], nodes[i].coords[1]);
        }
        float cx = 0.5f * (pts[0].X + pts[2].X);
        float cy = 0.5f * (pts[0].Y + pts[2].Y);
        System.Drawing.Drawing2D.Matrix m = new System.Drawing.Drawing2D.Matrix();
        // Append order applies these steps in sequence: translate to the origin, scale, then
        // translate back. TransformPoints on a Point[] stores integer results.
        m.Translate(-cx, -cy, System.Drawing.Drawing2D.MatrixOrder.Append);
        m.Scale(scale, scale, System.Drawing.Drawing2D.MatrixOrder.Append);
        m.Translate(cx, cy, System.Drawing.Drawing2D.MatrixOrder.Append);
        m.TransformPoints(pts);
        m.Dispose();
        if (colorArgb != -1) {
          using (SolidBrush fb3 = new SolidBrush(Color.FromArgb(colorArgb)))
          pm.G.FillPolygon(fb3, pts);
        }
        pm.G.DrawPolygon(pen, pts);
        return;
      }
      Point[] pts2 = new Point[4];
      for (int j = 0; j < 4; j++) {
        pts2[j] = pm.WCtoDC(nodes[j].coords[0], nodes[j].coords[1]);
      }
      if (colorArgb != -1) {
        using (SolidBrush fb32 = new SolidBrush(Color.FromArgb(colorArgb)))
        pm.G.FillPolygon(fb32, pts2);
      }
      pm.G.DrawPolygon(pen, pts2);
    }

    /// <summary>
    /// flag is not used, and drawing requires parent to be set.
    /// </summary>
    public override void FillHeatColor(PlotManager pm, int flag) {
      FillHeatColorP(pm, this, parent);
    }

    static void FillHeatColorP(PlotManager pm, PlotRectangleElement re, PlotElementList pl) {
      Point[] pts = new Point[4];
      for (int i = 0; i < 4; i++) {
        pts[i] = pm.WCtoDC(re.nodes[i].coords[0], re.nodes[i].coords[1]);
      }
      float sT = pl.scaleT;
      // Only the first three nodes enter the average: temperatures 10, 20 and 30 with minT 0 and
      // scaleT 2 give index 40. Alpha comes from pm.TransparenceFactor.
      float f = (re.nodes[0].temperature + re.nodes[1].temperature + re.nodes[2].temperature) / 3f;
      f -= pl.minT;
      f *= sT;
      float fR = PlotManager.GetColor(PlotManager.eColor.R, (int)f);
      float fG = PlotManager.GetColor(PlotManager.eColor.G, (int)f);
      float fB = PlotManager.GetColor(PlotManager.eColor.B, (int)f);
      int iR = (int)(255 * fR);
      int iG = (int)(255 * fG);
      int iB = (int)(255 * fB);
      using (SolidBrush fb = new SolidBrush(Color.FromArgb(pm.TransparenceFactor, iR, iG, iB)))
      pm.G.FillPolygon(fb, pts);
    }
  }
}
