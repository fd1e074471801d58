/*
 * Typed enumerator over BaseObject items that follows the IEnumerator pattern: MoveNext, then
 * Current, with Reset to restart.
 */
namespace Brivelin.CyCore.Collections
{
   /// <summary>
   /// Typed object enumerator.
   /// </summary>

   public interface IBaseObjectEnumerator
   {

     #region ---------- properties ----------

      BaseObject Current { get; }

     #endregion ----- properties -----

     #region ---------- methods ----------

      bool MoveNext();
      void Reset();

     #endregion ----- methods -----

   }

}
