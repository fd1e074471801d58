using System;
using System.Collections;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Collection.
    /// </summary>
    [Serializable]
    public class NcBaseObjCollection : CollectionBase
    {
        /// <summary>
        /// Default Ctor.
        /// </summary>
        public NcBaseObjCollection()
        {
        }

        /// <summary>
        /// Neues Objekt fügen.
        /// </summary>
        /// <param name="obj">Neues Objekt.</param>
        /// <returns>Indexposition.</returns>
        public int Add(NcBaseObj obj)
        {
            // A typed wrapper over CollectionBase. Duplicates are allowed and null is not filtered
            // out.
            return List.Add(obj);
        }

        /// <summary>
        /// Indexposition.
        /// </summary>
        /// <param name="obj">Objekt welches gesucht wird.</param>
        /// <returns>Indexposition, ansonsten -1.</returns>
        public int IndexOf(NcBaseObj obj)
        {
            return List.IndexOf(obj);
        }

        /// <summary>
        /// Objekt entfernen.
        /// </summary>
        /// <param name="obj">Objekt.</param>
        public void Remove(NcBaseObj obj)
        {
            // Removes only the first occurrence.
            List.Remove(obj);
        }

        /// <summary>
        /// Einfügen an einer Indexposition.
        /// </summary>
        /// <param name="obj">Objekt welches gefügt werden soll.</param>
        /// <param name="iPos">Indexposition.</param>
        public void Insert(NcBaseObj obj, int iPos)
        {
            // The arguments are taken as (object, position), the reverse of IList.Insert.
            List.Insert(iPos, obj);
        }

        /// <summary>
        /// Indexer.
        /// </summary>
        public NcBaseObj this[int i]
        {
            // The cast fails if a foreign type was placed into the list through the untyped
            // interface.
            get { return (NcBaseObj)List[i]; }
            set { List[i] = value; }
        }
    }
}
