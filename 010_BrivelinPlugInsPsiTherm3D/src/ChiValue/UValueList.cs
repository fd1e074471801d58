/*
 * Keeps U-value rows with a deep copy, a replace-by-copy, a search for a matching row and a total
 * over all rows. Clone and CopyValuesFrom copy each row through UValueRowData.Clone rather than
 * sharing row objects.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using NineRays.Obfuscator;

namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
    [Serializable]
    public class UValueList:List<UValueRowData>,ICloneable
    {
        #region Constructors
        [NotObfuscate]
        public UValueList() {}
        protected UValueList(SerializationInfo info, StreamingContext context) {}
        #endregion Constructors
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {}
        public object Clone()
        {
            UValueList res = new UValueList();
            foreach(UValueRowData u in this)
                res.Add(u.Clone() as UValueRowData);
            return res;
        }
        public void  CopyValuesFrom(UValueList src)
        {
            Clear();
            foreach(UValueRowData u in src)
                Add(u.Clone() as UValueRowData);
        }
        /// <summary>
        /// Returns the index of the first row whose Value and Factor each lie within 0.000001 of
        /// u's and whose Name matches ignoring case. Area is not compared, and -1 means no match.
        /// </summary>
        public int FindRedundantItem(UValueRowData u)
        {
            foreach(UValueRowData a in this) {
                if (Math.Abs(a.Value - u.Value) < 0.000001)
                    if (Math.Abs(a.Factor - u.Factor) < 0.000001)
                        if (string.Compare (a.Name ,u.Name ,true) == 0)
                            return IndexOf(a);
            }
            return -1;
        }
        #region Property Sum
        public double Sum {
            get {
                // An empty list totals 0. For example, rows (0.3, 10, 1) and (0.5, 4, 0.8) give 3
                // + 1.6 = 4.6.
                double res = 0;
                foreach(UValueRowData u in this)
                    res += u.Sum;
                return res;
            }
        }
        #endregion Property Sum
    }
}
