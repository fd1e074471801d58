using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyNcStruct.Solids;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Basis aller Bewegungen.
    /// </summary>
    [Serializable]
    public class NcMovementBase : ISerializable
    {
        /// <summary>
        /// X Wert.
        /// </summary>
        protected NcParaValue mValX;
        /// <summary>
        /// Y Wert.
        /// </summary>
        protected NcParaValue mValY;
        /// <summary>
        /// Z Wert.
        /// </summary>
        protected NcParaValue mValZ;

        /// <summary>
        /// Default.
        /// </summary>
        public NcMovementBase() 
        { 
        }
        /// <summary>
        /// Ziffer oder Vektor.
        /// </summary>
        /// <param name="val">Vektor.</param>
        public NcMovementBase(Vector3 val)
        {
            // Constant values. The null text marks them as plain numbers.
            mValX = new NcParaValue(val.x, null);
            mValY = new NcParaValue(val.y, null);
            mValZ = new NcParaValue(val.z, null);
        }
        /// <summary>
        /// Character basiert.
        /// </summary>
        /// <param name="x">Parameterfläche x.</param>
        /// <param name="y">Parameterfäche y.</param>
        /// <param name="z">Parameterfläche z.</param>
        public NcMovementBase(string x, string y, string z)
        {
            // Text-based values start at 0 and get their number only through ComputeValues.
            mValX = new NcParaValue(0, x);
            mValY = new NcParaValue(0, y);
            mValZ = new NcParaValue(0, z);
        }

        #region Serialization
        // Deserialization ctor
        /// <summary>
        /// Standardserialisieurng.
        /// </summary>
        /// <param name="info">Serialisierungsinformation.</param>
        /// <param name="context">Streaming Context.</param>
        protected NcMovementBase(SerializationInfo info, StreamingContext context)
        {
            // The keys must match those in GetObjectData. The movement type is restored by the
            // runtime class, not stored as a value.
            mValX = (NcParaValue)info.GetValue(StringTable.Get(792), typeof(NcParaValue));
            mValY = (NcParaValue)info.GetValue(StringTable.Get(801), typeof(NcParaValue));
            mValZ = (NcParaValue)info.GetValue(StringTable.Get(810), typeof(NcParaValue));
        }

        // Serialization function
        /// <summary>
        /// Standardserialisieurng.
        /// </summary>
        /// <param name="info">Serialisierungsinformation.</param>
        /// <param name="context">Streaming Context.</param>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue(StringTable.Get(792), this.mValX);
            info.AddValue(StringTable.Get(801), this.mValY);
            info.AddValue(StringTable.Get(810), this.mValZ);
        }
        #endregion

        /// <summary>
        /// Kopieren der Bewegung.
        /// </summary>
        /// <param name="src">Quelle.</param>
        protected void Copy(NcMovementBase src)
        {
            // Kopieren der Values:
            this.mValX = (NcParaValue)src.mValX.Clone();
            // All three values must be present; a null value throws here.
            this.mValY = (NcParaValue)src.mValY.Clone();
            this.mValZ = (NcParaValue)src.mValZ.Clone();
        }

        /// <summary>
        /// X Property.
        /// </summary>
        public String cValX
        {
            get
            {
                return (this.mValX.cVal);
            }
            set
            {
                this.mValX.cVal = value;
            }
        }
        /// <summary>
        /// Y Property.
        /// </summary>
        public String cValY
        {
            get
            {
                return (this.mValY.cVal);
            }
            set
            {
                this.mValY.cVal = value;
            }
        }
        /// <summary>
        /// Z Property.
        /// </summary>
        public String cValZ
        {
            get
            {
                return (this.mValZ.cVal);
            }
            set
            {
                this.mValZ.cVal = value;
            }
        }

        /// <summary>
        /// Double X Property.
        /// </summary>
        public double dValX
        {
            get
            {
                return (this.mValX.dVal);
            }
            set
            {
                this.mValX.dVal = value;
            }
        }
        /// <summary>
        /// Double Y Property.
        /// </summary>
        public double dValY
        {
            get
            {
                return (this.mValY.dVal);
            }
            set
            {
                this.mValY.dVal = value;
            }
        }

        /// <summary>
        /// Double Z Property.
        /// </summary>
        public double dValZ
        {
            get
            {
                return (this.mValZ.dVal);
            }
            set
            {
                this.mValZ.dVal = value;
            }
        }

        /// <summary>
        /// Kopieren der Bewegung.
        /// </summary>
        /// <returns>Keine virtuelle Implemenation.</returns>
        public virtual NcMovementBase Clone()
        {
            // The base class cannot copy itself, so every concrete movement has to override this.
            return (null);
        }

        /// <summary>
        /// Alle Bewegungen verlaufen dennoch immer über Matritzen.
        /// So einfach ist eine Movement für einen Solid dargestellt.
        /// </summary>
        public virtual Matrix34 Matrix
        {
            get
            {
                // The base movement contributes identity.
                return(new Matrix34());
            }
        }

        /// <summary>
        /// Bewegungstyp.
        /// </summary>
        public virtual int Typ
        {
            get
            {
                return -1;
            }
        }

        /// <summary>
        /// Anzahl der Spiegelelemente.
        /// </summary>
        internal virtual int CntMirrows
        {
            get
            {
                // Only a movement that mirrors would return an odd number here; translations and
                // rotations never do.
                return 0;
            }
        }

        /// <summary>
        /// Ermittlung des Translationswertes 
        /// entweder Konstant oder Parameter.
        /// </summary>
        /// <param name="baseObj">Objektbasis.</param>
        /// <param name="parentParaList">Elternparameterliste.</param>
        public virtual void ComputeValues(NcBaseObj baseObj, NcParaCollection parentParaList)
        {
            try
            {
                // Errors are swallowed. A value that fails keeps its previous number, and the axes
                // after it are skipped.
                this.mValX.ComputeValues(baseObj, parentParaList);
                this.mValY.ComputeValues(baseObj, parentParaList);
                this.mValZ.ComputeValues(baseObj, parentParaList);
            }
            catch
            {
            }
        }
    }

    /// <summary>
    /// Rotation.
    /// </summary>
    [Serializable]
    public class NcMovementRotation : NcMovementBase
    {
        /// <summary>
        /// Default wobei die Einheit Radiant ist.
        /// </summary>
		public NcMovementRotation()
        {
        }
        /// <summary>
        /// Einheit in Radiant.
        /// </summary>
        /// <param name="rotRad">Rotation base Vector.</param>
		public NcMovementRotation(Vector3 rotRad) : base(rotRad)
        {
        }
        /// <summary>
        /// Verwenden von Ziffern als Text.
        /// </summary>
        /// <param name="x">Parameterzeichenkette für x Koordinate.</param>
        /// <param name="y">Parameterzeichenkette für y Koordinate.</param>
        /// <param name="z">Parameterzeichenkette für z Koordinate.</param>
        public NcMovementRotation(string x, string y, string z)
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
        protected NcMovementRotation(SerializationInfo info, StreamingContext context) : base(info, context)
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
            // A copy made through the default constructor, with the values cloned by Copy.
            NcMovementRotation clone = new NcMovementRotation();
            clone.Copy(this);
            return (clone);
        }

        /// <summary>
        /// Rotationsmatrix.
        /// </summary>
        public override Matrix34 Matrix
        {
            get
            {
                Matrix34 mat = new Matrix34();

                // Angles with a magnitude of 1e-10 or less are treated as zero, and no matrix is
                // multiplied for that axis.
                if (Util.Abs(this.mValX.dVal) > 0.0000000001)
                    mat *= Matrix34.RotationX(Util.Cos(this.mValX.dVal), Util.Sin(this.mValX.dVal));
                if (Util.Abs(this.mValY.dVal) > 0.0000000001)
                    mat *= Matrix34.RotationY(Util.Cos(this.mValY.dVal), Util.Sin(this.mValY.dVal));
                if (Util.Abs(this.mValZ.dVal) > 0.0000000001)
					mat *= Matrix34.RotationZ(Util.Cos(this.mValZ.dVal), Util.Sin(this.mValZ.dVal));

                return (mat);
            }
        }

        /// <summary>
        /// Bewegungstyp.
        /// </summary>
        public override int Typ
        {
            get
            {
                // Type 2 is shared with the degree subclass.
                return (2);
            }
        }
    }

    /// <summary>
    /// Rotation.
    /// </summary>
    [Serializable]
    public class NcMovementRotationGRAD : NcMovementRotation
    {
        /// <summary>
        /// Default wobei die Einheit Grad ist.
        /// </summary>
		public NcMovementRotationGRAD()
        {
        }
        /// <summary>
        /// Einheit in GRAD.
        /// </summary>
        /// <param name="rotRad">Rotation base Vector.</param>
		public NcMovementRotationGRAD(Vector3 rotRad) : base(rotRad)
        {
        }
        /// <summary>
        /// Verwenden von Ziffern als Text.
        /// </summary>
        /// <param name="x">Parameterzeichenkette für x Koordinate.</param>
        /// <param name="y">Parameterzeichenkette für y Koordinate.</param>
        /// <param name="z">Parameterzeichenkette für z Koordinate.</param>
        public NcMovementRotationGRAD(string x, string y, string z)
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
        protected NcMovementRotationGRAD(SerializationInfo info, StreamingContext context)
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
            // Cloned as the degree type, so the degree conversion is kept on the copy.
            NcMovementRotationGRAD clone = new NcMovementRotationGRAD();
            clone.Copy(this);
            return (clone);
        }

        /// <summary>
        /// Ermittlung des Rotationswertes 
        /// entweder Konstant oder Parameter.
        /// </summary>
        /// <param name="baseObj">Objektbasis.</param>
        /// <param name="parentParaList">Elternparameterliste.</param>
		public override void ComputeValues(NcBaseObj baseObj, NcParaCollection parentParaList)
        {
            try
            {
                // Degrees are converted to radians after evaluation. For example, 90 becomes 90 *
                // pi / 180, about 1.5708. The base Matrix then works in radians.
                double ff = Math.PI / 180.0;
                // Each axis is evaluated and converted in turn. An exception stops the remaining
                // axes without being reported.
                this.mValX.ComputeValues(baseObj, parentParaList);
                this.mValX.dVal = this.mValX.dVal * ff;
                this.mValY.ComputeValues(baseObj, parentParaList);
                this.mValY.dVal = this.mValY.dVal * ff;
                this.mValZ.ComputeValues(baseObj, parentParaList);
                this.mValZ.dVal = this.mValZ.dVal * ff;
            }
            catch
            {
            }
        }

    }
}
