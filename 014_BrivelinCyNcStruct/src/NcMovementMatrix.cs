/*
 * Holds a finished Matrix34 as a movement, instead of building one from parameter strings.
 * Serialization writes the matrix under the key "mat", and the serialization constructor reads
 * that same key back, so the two must change together.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyMath;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Feste Lage: die Bewegung ist eine fertige Matrix (Balkenachse, TransformCoordinates).
    /// </summary>
    [Serializable]
    public class NcMovementMatrix : NcMovementBase
    {
        private Matrix34 mMat;

        public NcMovementMatrix(Matrix34 matrix)
        {
            mMat = new Matrix34(matrix);
        }

        protected NcMovementMatrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            mMat = (Matrix34)info.GetValue("mat", typeof(Matrix34));
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("mat", mMat);
        }

        public override NcMovementBase Clone()
        {
            // Clone goes through the public constructor, which wraps the stored matrix in a new
            // Matrix34.
            return new NcMovementMatrix(mMat);
        }

        public override Matrix34 Matrix
        {
            get { return new Matrix34(mMat); }
        }

        public override int Typ
        {
            // Type code 4; the mirror movement uses 3.
            get { return 4; }
        }
    }
}
