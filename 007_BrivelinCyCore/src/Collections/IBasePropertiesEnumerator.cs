/*
 * Typed enumerator over BaseProperties items that follows the IEnumerator pattern: MoveNext, then
 * Current, with Reset to restart.
 */
using Brivelin.CyCore;

namespace Brivelin.CyCore.Collections
{
   /// <summary>
   /// Typed object enumerator.
   /// </summary>

   public interface IBasePropertiesEnumerator
   {

     #region ---------- properties ----------

      BaseProperties Current { get; }

     #endregion ----- properties -----

     #region ---------- methods ----------

      bool MoveNext();
      void Reset();

     #endregion ----- methods -----

   }

}
