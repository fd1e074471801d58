/*
 * Draws a boundary-condition segment between two nodes, with the stroke chosen by the condition
 * type. Neumann is a fixed black dash-dot line. Dirichlet maps t1, and Robin maps t1 and then t2,
 * through the parent list's minT and scaleT to a color index for PlotManager.GetColor. The parent
 * field must be set before a Dirichlet or Robin segment is drawn, and it is not part of the
 * serialized state.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;

namespace DraraLio.Fem2DHeat.Plot {
  [Serializable]
  public class PlotBCElement : PlotElementBase {
    /// <summary>
    /// These explicit numbers are what gets stored when type is serialized under "ty".
    /// </summary>
    public enum eBCType { Neumann = 2, Dirichlet = 1, Robin = 3 };
    public eBCType type = eBCType.Neumann;
    /// <summary>
    /// Temperatures used for coloring; Neumann drawing ignores both.
    /// </summary>
    public float t1 = 0, t2 = 0;

    public PlotBCElement(HeatNode n1, HeatNode n2, eBCType type, float t1, float t2)
      : base(2) {
      nodes[0] = n1;
      nodes[1] = n2;
      this.type = type;
      this.t1 = t1;
      this.t2 = t2;
    }

    #region ser

    protected PlotBCElement(SerializationInfo info, StreamingContext context)
      : base(info, context) {
      type = (eBCType)info.GetValue("ty", typeof(eBCType));
      t1 = (float)info.GetValue("t1", typeof(float));
      t2 = (float)info.GetValue("t2", typeof(float));
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context) {
      base.GetObjectData(info, context);
      info.AddValue("ty", type);
      info.AddValue("t1", t1);
      info.AddValue("t2", t2);
    }
    #endregion

    #region Draw

    /// <summary>
    /// Every case replaces the incoming pen with a locally created one and disposes that one here;
    /// the caller's pen is neither used nor disposed.
    /// </summary>
    public override void DrawBorder(PlotManager pm, Pen pen) {
      switch (type) {
        case eBCType.Neumann:
          pen = new Pen(Color.Black, 3);
          pen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot;
          Point p1 = pm.WCtoDC(nodes[0].coords[0], nodes[0].coords[1]);
          Point p2 = pm.WCtoDC(nodes[1].coords[0], nodes[1].coords[1]);
          pm.G.DrawLine(pen, p1, p2);
          pen.Dispose();
          return;
        case eBCType.Dirichlet:
          // Example: t1=50, minT=0 and scaleT=2 give index 100. Each returned channel is
          // multiplied by 255 and truncated, and Color.FromArgb requires every component to be
          // within 0..255.
          float fT = (t1 - parent.minT) * parent.scaleT;
          float fR = PlotManager.GetColor(PlotManager.eColor.R, (int)fT);
          float fG = PlotManager.GetColor(PlotManager.eColor.G, (int)fT);
          float fB = PlotManager.GetColor(PlotManager.eColor.B, (int)fT);
          int iR = (int)(255 * fR);
          int iG = (int)(255 * fG);
          int iB = (int)(255 * fB);
          pen = new Pen(Color.FromArgb(iR, iG, iB), 3);
          pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;
          Point p11 = pm.WCtoDC(nodes[0].coords[0], nodes[0].coords[1]);
          Point p22 = pm.WCtoDC(nodes[1].coords[0], nodes[1].coords[1]);
          pm.G.DrawLine(pen, p11, p22);
          pen.Dispose();
          return;
        // Robin strokes are width 2 with a dash-dot-dot pattern, thinner than the width-3 strokes
        // of the other two types.
        case eBCType.Robin: {
            float xDim = nodes[1].coords[0] - nodes[0].coords[0];
            float yDim = nodes[1].coords[1] - nodes[0].coords[1];
            float len = (float)Math.Sqrt(xDim * xDim + yDim * yDim);
            // Only the Robin branch skips segments shorter than 1e-5 in world units.
            if (len < 1e-5) { return; }
            float fT1 = (t1 - parent.minT) * parent.scaleT;
            float f1R = PlotManager.GetColor(PlotManager.eColor.R, (int)fT1);
            float f1G = PlotManager.GetColor(PlotManager.eColor.G, (int)fT1);
            float f1B = PlotManager.GetColor(PlotManager.eColor.B, (int)fT1);
            int i1R = (int)(255 * f1R);
            int i1G = (int)(255 * f1G);
            int i1B = (int)(255 * f1B);
            pen = new Pen(Color.FromArgb(i1R, i1G, i1B), 2);
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot;
            Point p111 = pm.WCtoDC(nodes[0].coords[0], nodes[0].coords[1]);
            Point p222 = pm.WCtoDC(nodes[1].coords[0], nodes[1].coords[1]);
            pm.G.DrawLine(pen, p111, p222);
            pen.Dispose();
            // The t2 stroke uses the same endpoints, so it is drawn over the t1 stroke.
            fT1 = (t2 - parent.minT) * parent.scaleT;
            f1R = PlotManager.GetColor(PlotManager.eColor.R, (int)fT1);
            f1G = PlotManager.GetColor(PlotManager.eColor.G, (int)fT1);
            f1B = PlotManager.GetColor(PlotManager.eColor.B, (int)fT1);
            i1R = (int)(255 * f1R);
            i1G = (int)(255 * f1G);
            i1B = (int)(255 * f1B);
            pen = new Pen(Color.FromArgb(i1R, i1G, i1B), 2);
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot;
            p111 = pm.WCtoDC(nodes[0].coords[0], nodes[0].coords[1]);
            p222 = pm.WCtoDC(nodes[1].coords[0], nodes[1].coords[1]);
            pm.G.DrawLine(pen, p111, p222);
            pen.Dispose(); }
          return;
      }
    }
    #endregion
  }
}
