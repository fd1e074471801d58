/*
 * Typed enumerator over CustomTask items that follows the IEnumerator pattern: call MoveNext
 * before reading Current, and call Reset to restart.
 */
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCore.Collections
{
    /// <summary>
    /// Typed object enumerator.
    /// </summary>
    ///
    public interface ICustomTaskEnumerator
    {
    #region ---------- properties ----------

    CustomTask Current { get; }
    #endregion ----- properties -----

    #region ---------- methods ----------
    bool MoveNext();
    void Reset();
    #endregion ----- methods -----
  }
}
