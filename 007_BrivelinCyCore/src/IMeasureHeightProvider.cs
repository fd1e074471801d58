/*
 * Exposes one read-only double, MeasureHeight, that implementations supply.
 */
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
   public interface IMeasureHeightProvider
   {
      #region ---------- properties ----------

      double MeasureHeight { get; }

      #endregion ----- properties -----
   }

}
