using System;
using System.Collections;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Liste der Bewegungen eines Objektes; sie werden in Listenreihenfolge multipliziert.
    /// </summary>
    [Serializable]
    public class NcMovementCollection : CollectionBase
    {
        public NcMovementCollection()
        {
        }

        public int Add(NcMovementBase obj)
        {
            return List.Add(obj);
        }

        /// <summary>
        /// Translation aus Parameterzeichenketten.
        /// </summary>
        public int AddTranslation(string x, string y, string z)
        {
            return List.Add(new NcMovementTranslation(x, y, z));
        }

        /// <summary>
        /// Rotation in Grad aus Parameterzeichenketten.
        /// </summary>
        public int AddRotationGRAD(string x, string y, string z)
        {
            return List.Add(new NcMovementRotationGRAD(x, y, z));
        }

        public NcMovementBase this[int i]
        {
            get { return (NcMovementBase)List[i]; }
            set { List[i] = value; }
        }
    }
}
