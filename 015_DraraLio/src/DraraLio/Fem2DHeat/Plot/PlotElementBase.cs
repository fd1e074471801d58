/*
 * Base for plotted mesh elements. It holds the node array and the owning list, serializes the
 * nodes under "nn", and declares drawing and hit-test hooks that do nothing here. CutInTempHight
 * walks the edges 0-1, 1-2 and 2-0 with HeatNode.CalcIntersect to find where an isotherm level
 * crosses the element.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;

namespace DraraLio.Fem2DHeat.Plot {
  [Serializable]
  public abstract class PlotElementBase : ISerializable {
    public HeatNode[] nodes;
    /// <summary>
    /// Not serialized, so a deserialized element has it null.
    /// </summary>
    public PlotElementList parent;

    public PlotElementBase(int n) {
      nodes = new HeatNode[n];
    }

    #region ser

    protected PlotElementBase(SerializationInfo info, StreamingContext context) {
      nodes = (HeatNode[])info.GetValue("nn", typeof(HeatNode[]));
    }

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
      info.AddValue("nn", nodes);
    }
    #endregion

    /// <summary>
    /// Moves each node in place; a node object held by several elements is moved again by each
    /// element's call.
    /// </summary>
    public void Translate2D(float tx, float ty, float fCos, float fSin) {
      foreach (HeatNode n in nodes) {
        n.Translate2D(tx, ty, fCos, fSin);
      }
    }

    #region Tempereture

    /// <summary>
    /// находит точки прилежания на сечении высоты tempHight.
    /// </summary>
    /// <returns>возвращает true, если торцы ячейки пересекают сечение два раза;
    /// возвращает false в остальных случаях.
    /// </returns>
    public virtual bool CutInTempHight(float tempHight, ref HeatNode node1, ref HeatNode node2) {
      // общий счетчик пересечений
      int cntTotalCr = 0;

      // n00 only selects which caller node CalcIntersect fills: node1 for the first crossing and
      // node2 for the second. Both must be non-null, distinct objects.
      HeatNode n00 = node1;

      if (HeatNode.CalcIntersect(nodes[0], nodes[1], tempHight, ref n00)) {
        cntTotalCr++;
      }
      if (cntTotalCr == 0) {
        n00 = node1;
      }
      else {
        n00 = node2;
      }

      if (HeatNode.CalcIntersect(nodes[1], nodes[2], tempHight, ref n00)) {
        cntTotalCr++;
      }
      // Exactly two crossings end the search. With only one crossing, node1 has been filled but
      // false is returned. Only nodes 0 to 2 are checked, so a fourth node is never used here.
      if (cntTotalCr == 2) {
        return true;
      }

      if (cntTotalCr == 0) {
        n00 = node1;
      }
      else {
        n00 = node2;
      }
      if (HeatNode.CalcIntersect(nodes[2], nodes[0], tempHight, ref n00)) {
        cntTotalCr++;
      }
      if (cntTotalCr == 2) {
        return true;
      }

      return false;
    }
    #endregion

    #region Draw

    public virtual void DrawBorder(PlotManager pm, Pen pen) {
    }

    public virtual void FillHeatColor(PlotManager pm, int flag) {
    }

    public virtual void DrawText(string s, PlotManager pm) {
    }

    public virtual void DrawHeatFlow(PlotManager pm, float scale) {
    }
    #endregion

    /// <summary>
    /// Default hooks report no hit, with temperature 0.
    /// </summary>
    public virtual Boolean Intersection(float x, float y, out float temperature) {
      temperature = 0;
      return false;
    }

    public virtual Boolean Intersection(float x, float y, out float temperature, bool outSideIsTrue) {
      temperature = 0;
      return false;
    }
  }
}
