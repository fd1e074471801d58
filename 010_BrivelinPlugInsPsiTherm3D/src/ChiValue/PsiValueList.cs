/*
 * Holds psi rows as a List<PsiValueRowData> and adds deep copying and a total. Clone and
 * CopyValuesFrom both add a Clone of every row, so edits made through the copy never reach the
 * source rows.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

using NineRays.Obfuscator;

namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
    [Serializable]
    public class PsiValueList : List<PsiValueRowData>, ICloneable 
    {
        [NotObfuscateAttribute]
        public PsiValueList() : base() { }

        protected PsiValueList(SerializationInfo info, StreamingContext context) : base() { }

        #region ICloneable Members

        public object Clone()
        {
            PsiValueList x = new PsiValueList();
            foreach (PsiValueRowData cur in this)
            {
                x.Add(cur.Clone() as PsiValueRowData);
            }
            return x;
        }

        #endregion

        /// <summary>
        /// Clears this list first and then fills it with copies of the rows of src, so afterwards
        /// it holds exactly as many rows as src.
        /// </summary>
        public void CopyValuesFrom(PsiValueList src)
        {
            this.Clear();
            foreach (PsiValueRowData cur in src)
            {
                this.Add(cur.Clone() as PsiValueRowData);
            }
        }

        /// <summary>
        /// Adds each row's unrounded Sum, and an empty list gives 0.0. For example, rows with Sums
        /// 0.6 and 0.1 give 0.7, within double precision.
        /// </summary>
        public double Sum
        {
            get
            {
                double sum = 0.0;
                foreach (PsiValueRowData cur in this)
                {
                    sum += cur.Sum;
                }
                return sum;
            }
        }
        #region ISerializable Members

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
        }
        #endregion
    }
}
