using System;
using System.Collections;

namespace Brivelin.CyAEC.Elements.Stair.StairMath
{
    /// <summary>
    /// Untyped CollectionBase list of curve elements; the typed members only cast, so an element of
    /// another type added through the IList interface throws when read by the indexer.
    /// </summary>
    public class CurveBaseEleCollection : CollectionBase
    {
        #region Ctor

        public CurveBaseEleCollection()
        {

        }

        #endregion

        public int Add(CurveBaseEle p)
        {
            return List.Add(p);
        }

        /// <summary>
        /// Adds all the elements to this collection
        /// </summary>
        /// <param name="pcol">collection</param>
        public void AddRange(CurveBaseEleCollection pcol)
        {
            IEnumerator move = pcol.GetEnumerator();
            while (move.MoveNext())
            {
                CurveBaseEle e = (CurveBaseEle)move.Current;
                int index = List.Add(e);
            }
        }

        /// <summary>
        /// Performs the search for the index in between the items in the list.
        /// </summary>
        /// <param name="p">element</param>
        /// <returns></returns>
        public int IndexOf(CurveBaseEle p)
        {
            return List.IndexOf(p);
        }

        /// <summary>
        /// Setter and Getter gets the element with index i.
        /// </summary>
        public CurveBaseEle this[int i]
        {
            get { return (CurveBaseEle)List[i]; }
            set { List[i] = value; }
        }
    }
}
