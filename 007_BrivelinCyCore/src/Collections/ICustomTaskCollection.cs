/*
 * Minimal typed collection contract for CustomTask items. It gives Count, synchronization members,
 * CopyTo into a CustomTask array starting at arrayIndex, and a typed enumerator from
 * GetEnumerator.
 */
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyCore.PlugIn;

namespace Brivelin.CyCore.Collections
{
    /// <summary>
    /// Typed object collection interface.
    /// </summary>
    ///
    public interface ICustomTaskCollection
    {
    #region ---------- properties ----------

    int Count { get; }
    bool IsSynchronized { get; }

    object  SyncRoot { get; }
    #endregion ----- properties -----

    #region ---------- methods ----------
    void CopyTo(CustomTask[] array, int arrayIndex);
    ICustomTaskEnumerator GetEnumerator();
    #endregion ----- methods -----
  }
}
