/*
 * Lets an object supply a list of 3D lines (a Line3List) through one read-only property,
 * MeasureIntersectionLines.
 */
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.CyCore
{
   public interface IMeasureIntersectionLinesProvider
   {
      #region ---------- properties ----------

      Line3List MeasureIntersectionLines { get; }

      #endregion ----- properties -----
   }

}
