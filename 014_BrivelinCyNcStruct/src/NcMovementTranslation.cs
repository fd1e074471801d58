using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyNcStruct.Solids;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Translation.
    /// </summary>
    [Serializable]
    public class NcMovementTranslation : NcMovementBase
    {
        /// <summary>
        /// Der Default.
        /// </summary>
        public NcMovementTranslation()
        {
        }
        /// <summary>
        /// Translationswerte als Vektor vorgeben.
        /// </summary>
        /// <param name="trans">Translation.</param>
		public NcMovementTranslation(Vector3 trans) : base(trans)
        {
        }

        /// <summary>
        /// Selber alles bauen wie man es will und der Typ ist hier schon vorgegeben.
        /// </summary>
        /// <param name="x">Parameterzeichenkette für x Koordinate.</param>
        /// <param name="y">Parameterzeichenkette für y Koordinate.</param>
        /// <param name="z">Parameterzeichenkette für z Koordinate.</param>
        public NcMovementTranslation(string x, string y, string z)
            : base(x, y, z)
        {
        }

        #region Serialization
        // Deserialization ctor
        /// <summary>
        /// Standardserialisieurng.
        /// </summary>
        /// <param name="info">Serialisierungsinformation.</param>
        /// <param name="context">Streaming Context.</param>
        protected NcMovementTranslation(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        // Serialization function
        /// <summary>
        /// Standardserialisieurng.
        /// </summary>
        /// <param name="info">Serialisierungsinformation.</param>
        /// <param name="context">Streaming Context.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
        #endregion

        /// <summary>
        /// Klonen bzw. kopieren.
        /// </summary>
        /// <returns>Kopie.</returns>
        public override NcMovementBase Clone()
        {
            NcMovementTranslation clone = new NcMovementTranslation();
            clone.Copy(this);
            return (clone);
        }

        /// <summary>
        /// Translationsmatrix.
        /// </summary>
        public override Matrix34 Matrix
        {
            get
            {
                // The X, Y and Z values are used directly as offsets.
                return(Matrix34.Translation(this.mValX.dVal, this.mValY.dVal, this.mValZ.dVal));
            }
        }

        /// <summary>
        /// Bewegungstyp.
        /// </summary>
        public override int Typ
        {
            get
            {
                // Type 1 tells translations apart from rotations in CompareMovements.
                return (1);
            }
        }
    }
}
