/*
 * Builds a rectangle of height textHeight centred on the segment from n1 to n2, as a text
 * footprint. Two such boxes are tested for overlap through their axis-aligned bounds. The
 * serialization pair stores and restores nothing, so a deserialized box has n null and textHeight
 * 0.
 */
using System;
using System.Runtime.Serialization;

namespace DraraLio.Fem2DHeat.Plot {
  [Serializable]
  public class PlotTextBox : ISerializable {

    /// <summary>углы бокса текста</summary>
    public HeatNode[] n;

    /// <summary>высота текста</summary>
    public float textHeight;

    /// <summary>какая-то инфа</summary>
    public Object tag;

    public PlotTextBox(HeatNode n1, HeatNode n2, float textHeight) {
      //нормировали вектор от n1 к n2
      HeatNode nv = HeatNode.Subtract2D(n2, n1);
      nv.Normalize2D();

      //получили вектор для смещения бокса настолько, чтобы на выходе было textHeight
      HeatNode offsetNode = new HeatNode(-nv.Y * textHeight * 0.5f, nv.X * textHeight * 0.5f, 0);

      //создаем сам бокс
      n = new HeatNode[4];
      // Corners run n1-offset, n2-offset, n2+offset, n1+offset. Example: n1 (0,0), n2 (4,0) and
      // height 2 give offset (0,1) and corners (0,-1), (4,-1), (4,1), (0,1). Equal n1 and n2 give
      // a zero offset and a point-sized box.
      n[0] = HeatNode.Subtract2D(n1, offsetNode);
      n[1] = HeatNode.Subtract2D(n2, offsetNode);
      n[2] = HeatNode.Addition2D(n2, offsetNode);
      n[3] = HeatNode.Addition2D(n1, offsetNode);

      this.textHeight = textHeight;
    }

    #region ser

    protected PlotTextBox(SerializationInfo info, StreamingContext context) {
    }

    public void GetObjectData(SerializationInfo info, StreamingContext context) {
    }
    #endregion

    #region Аксессоры
    public float MinX {
      get {
        return Math.Min(Math.Min(Math.Min(n[0].X, n[1].X), n[2].X), n[3].X);
      }
    }
    public float MaxX {
      get {
        return Math.Max(Math.Max(Math.Max(n[0].X, n[1].X), n[2].X), n[3].X);
      }
    }
    public float MinY {
      get {
        return Math.Min(Math.Min(Math.Min(n[0].Y, n[1].Y), n[2].Y), n[3].Y);
      }
    }
    public float MaxY {
      get {
        return Math.Max(Math.Max(Math.Max(n[0].Y, n[1].Y), n[2].Y), n[3].Y);
      }
    }
    #endregion

    #region Overlapping

    /// <summary>
    /// Bounding-box test with ISO_EPS of slack, so boxes that touch, or are apart by less than
    /// ISO_EPS, count as overlapping. Rotated boxes are compared only by their bounds.
    /// </summary>
    public static Boolean BoxOverlapping(PlotTextBox t1, PlotTextBox t2) {
      if (t1.MaxX < t2.MinX - HeatNode.ISO_EPS) { return false; }
      if (t1.MaxY < t2.MinY - HeatNode.ISO_EPS) { return false; }
      if (t1.MinX > t2.MaxX + HeatNode.ISO_EPS) { return false; }
      if (t1.MinY > t2.MaxY + HeatNode.ISO_EPS) { return false; }
      return true;
    }

    public static Boolean Overlapping(PlotTextBox t1, PlotTextBox t2) {
      if (BoxOverlapping(t1, t2)) return true;
      return false;
    }
    #endregion
  }
}
