using System;
using System.Runtime.Serialization;
using Brivelin.CyMath;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Spiegelung: jede Achse mit einem Wert ungleich 0 wird gespiegelt.
    /// </summary>
    [Serializable]
    public class NcMovementMirrow : NcMovementBase
    {
        /// <summary>
        /// Default: keine Achse gespiegelt.
        /// </summary>
        public NcMovementMirrow()
        {
        }

        /// <summary>
        /// Werte als Zahlen; ungleich 0 spiegelt die Achse.
        /// </summary>
        /// <param name="axes">Je Achse ein Wert.</param>
        public NcMovementMirrow(Vector3 axes) : base(axes)
        {
        }

        /// <summary>
        /// Verwenden von Ziffern oder Parametern als Text.
        /// </summary>
        public NcMovementMirrow(string x, string y, string z)
            : base(x, y, z)
        {
        }

        #region Serialization
        /// <summary>
        /// Standardserialisieurng.
        /// </summary>
        protected NcMovementMirrow(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        /// <summary>
        /// Standardserialisieurng.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
        #endregion

        /// <summary>
        /// Klonen bzw. kopieren.
        /// </summary>
        public override NcMovementBase Clone()
        {
            NcMovementMirrow clone = new NcMovementMirrow();
            clone.Copy(this);
            return (clone);
        }

        /// <summary>
        /// Spiegelmatrix: -1 auf jeder gespiegelten Achse.
        /// </summary>
        public override Matrix34 Matrix
        {
            get
            {
                return (Matrix34.Scaling(Mirrored(this.mValX) ? -1.0 : 1.0,
                                         Mirrored(this.mValY) ? -1.0 : 1.0,
                                         Mirrored(this.mValZ) ? -1.0 : 1.0));
            }
        }

        /// <summary>
        /// Bewegungstyp.
        /// </summary>
        public override int Typ
        {
            get
            {
                return (3);
            }
        }

        /// <summary>
        /// Anzahl der gespiegelten Achsen; eine ungerade Anzahl dreht den Solid um.
        /// </summary>
        internal override int CntMirrows
        {
            get
            {
                int count = 0;
                if (Mirrored(this.mValX)) count++;
                if (Mirrored(this.mValY)) count++;
                if (Mirrored(this.mValZ)) count++;
                return (count);
            }
        }

        private static bool Mirrored(NcParaValue value)
        {
            return (value != null) && (Util.Abs(value.dVal) > 0.0000000001);
        }
    }
}
