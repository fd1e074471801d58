using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Solid Basis.
    /// </summary>
    [Serializable]
    public class NcBaseSolid : NcBaseObj
    {
        #region protected Attribute

        /// <summary>
        /// Solid Objekt für diesen Knoten.
        /// </summary>
        protected SolidObj mSolid;
        /// <summary>
        /// Boolsche Operation.
        /// </summary>
        protected eBooleanOperation mBoolOp;
        #endregion

        /// <summary>
        /// Solidbasis NcBaseSolid.
        /// </summary>
        /// <param name="parent">Elternobjekt. Beachte: immer eine Ableitung von NcBaseNode verwenden.</param>
        public NcBaseSolid(NcBaseNode parent) : base(parent)
        {
            // Setting an identity matrix here means the lazy computation in Matrix is not
            // triggered for a solid.
            this.mMatrix = new Matrix34();
        }
        /// <summary>
        /// Solidbasis NcBaseSolid.
        /// </summary>
        /// <param name="parent">Elternobjekt. Beachte: immer eine Ableitung von NcBaseNode verwenden.</param>
        /// <param name="matrix">Lokale Translation des Solid. Liegt z.B. der importierte Solid nicht im Ursprung wird damit eine Verschiebung vollzogen.</param>
        public NcBaseSolid(NcBaseNode parent, Matrix34 matrix): base(parent)
        {
            // The given matrix is stored by reference, not copied. A null value lets Matrix
            // compute it lazily.
            this.mMatrix = matrix;
        }

        #region Serialization
        // Deserialization ctor
        /// <summary>
        /// Standardserialisieurng.
        /// </summary>
        /// <param name="info">Serialisierungsinformation.</param>
        /// <param name="context">Streaming Context.</param>
        protected NcBaseSolid(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The key must match the one written in GetObjectData below.
            mBoolOp = (eBooleanOperation)info.GetValue(StringTable.Get(770), typeof(eBooleanOperation));
        }
        #endregion

        /// <summary>
        /// Standardserialisieurng.
        /// </summary>
        /// <param name="info">Serialisierungsinformation.</param>
        /// <param name="context">Streaming Context.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The base data must be written first, and under different keys than the boolean
            // operation.
            base.GetObjectData(info, context);
            info.AddValue(StringTable.Get(770), this.mBoolOp);
        }

        /// <summary>
        /// Kopieren des Solidobjektes bzw. der Basis.
        /// </summary>
        /// <param name="src">Quelle.</param>
        protected override void Copy(NcBaseObj src)
        {
            base.Copy(src);
            NcBaseSolid srcSolid = src as NcBaseSolid;
            if (srcSolid != null)
            {
                // The solid object itself is not copied; the copy has to build its own geometry.
                this.mBoolOp = srcSolid.mBoolOp;
            }
        }

        /// <summary>
        /// Erzeugung eines Solids.
        /// </summary>
        /// <param name="globMatrix">Globalmatrix.</param>
        /// <returns>true bei Erfolg.</returns>
        public virtual bool CreateSolid(Matrix34 globMatrix)
        {
            // The base class builds nothing. Derived types return true only after they have
            // created mSolid.
            return (false);
        }

        /// <summary>
        /// Boolsche Operation.
        /// </summary>
        public eBooleanOperation BooleanOperation
        {
            get
            {
                return (this.mBoolOp);
            }
            set
            {
                this.mBoolOp = value;
            }
        }

        /// <summary>
        /// SolidObjekt.
        /// </summary>
        public SolidObj SolidObject
        {
            get
            {
                return (this.mSolid);
            }
            set
            {
                this.mSolid = value;
            }
        }

        /// <summary>
        /// Destruktor.
        /// </summary>
        public override void Dispose()
        {
            base.Dispose();

            // The solid is released after the lists; the reference is kept afterward.
            if (this.SolidObject != null)
                this.SolidObject.Dispose();
        }

        /// <summary>
        /// Erzeugung einer Ebene auf Basis regelmäßiger Solids.
        /// </summary>
        /// <param name="solidIndex">Index des Solid.</param>
        /// <param name="faceIndex">Index der Facette.</param>
        /// <returns>Die Ebene.</returns>
		public PlanePN GetPlaneFromSolid(int solidIndex, int faceIndex)
        {
            int cnt;
            // The mirror count decides below which side of the face the normal points.
            Matrix34 globMatrix = this.ComputeGlobalMatrix(out cnt);

            // A negative material ID means "inherit": the parent's ID is taken over. On a node
            // without a node parent, ParentBaseObj is null.
            if (MaterialID < 0)
            {
                this.MaterialID = ParentBaseObj.MaterialID;
            }

            // The solid is rebuilt with every call, so this is costly for repeated plane queries.
            if (this.CreateSolid(globMatrix))
            {
                // faceIndex must lie within the face list, or the indexer throws. solidIndex is
                // not used.
                Poly3Ex p = this.SolidObject.mCySolid.FacesPolys()[faceIndex];
				// An odd number of mirrors keeps the polygon normal. An even number, including
				// zero, inverts it.
				if(cnt % 2 != 0)
                {
                    return (new PlanePN(p.Contours[0].Points[0], p.Contours[0].GetPolygonPlane().Normal));
                }
                else
                {
                    return (new PlanePN(p.Contours[0].Points[0], p.Contours[0].GetPolygonPlane().Normal * -1d));
                }
            }
            // Null means that no solid could be created.
            return (null);
        }

        /// <summary>
        /// Erstellt das Solidobjekt dieses Knotens.
        /// </summary>
        /// <returns>true bei Erfolg.</returns>
        public bool ConstructSolidGeometry()
        {
            int cnt;
            // The mirror count of the whole chain is needed to decide whether MirrorSolid has to
            // flip the solid.
            Matrix34 globMatrix = this.ComputeGlobalMatrix(out cnt);

            if (MaterialID < 0)
            {
                MaterialID = ParentBaseObj.MaterialID;
            }

            if (this.CreateSolid(globMatrix))
            {
                // Mirroring must come after creation, because it acts on the new mSolid.
                this.MirrorSolid(cnt);
                return (true);
            }
            return (false);
        }

        /// <summary>
        /// True bzw. False Operationen mit Solids durchführen.
        /// </summary>
        /// <param name="boolObject">CyCom True bzw. False Interface.</param>
        /// <param name="accuracy">Genauigkeit.</param>
        /// <returns>true bei Erfolg.</returns>
		internal virtual bool ApplyBooleanOperation(bool boolObject, double accuracy)
        {
            // The base implementation does nothing and always reports success.
            return (true);
        }

        /// <summary>
        /// Spiegelt den Solid bei ungerader Anzahl der Spiegelelemente.
        /// </summary>
        /// <param name="cntMirrow">Anzahl der Spiegelelemente.</param>
        /// <returns>true.</returns>
        internal bool MirrorSolid(int cntMirrow)
        {
            if (this.mSolid != null)
            {
                // Only the parity matters: two mirrors cancel each other out. For example, a count
                // of 3 flips the solid and a count of 2 does not.
                if ((cntMirrow % 2) != 0)
                {
                    this.mSolid.Revert();
                }
            }
            return (true);
        }

        /// <summary>
        /// Verknüpft zwei Solids mit der boolschen Operation des zweiten Solids.
        /// </summary>
        /// <param name="objB">Knoten welcher den Solid enthält.</param>
        /// <returns>true bei Erfolg.</returns>
		internal virtual bool CombineSolid(NcBaseSolid objB)
        {
            // Combining a solid with itself is refused.
            if (this.mSolid.Equals(objB.mSolid))
                return (false);

            // The operation is taken from objB, the operand, not from this node.
            switch (objB.mBoolOp)
            {
                case eBooleanOperation.eDifference: // Kugel1 - Kugel2
                    this.mSolid.mCySolid = this.mSolid.mCySolid - objB.mSolid.mCySolid;
                    break;
                case eBooleanOperation.eUnion: // Kugel1 + Kugel2
                    this.mSolid.mCySolid = this.mSolid.mCySolid + objB.mSolid.mCySolid;
                    break;
                case eBooleanOperation.eIntersection: // Kugel1 * Kugel2
                    this.mSolid.mCySolid = this.mSolid.mCySolid * objB.mSolid.mCySolid;
                    break;
                default:
                    return (false);
            }
            // objB's solid is consumed: after success it is disposed and set to null, so it must
            // not be used again. On failure it is left untouched.
            objB.mSolid.Dispose();
            objB.mSolid = null;

            return (true);
        }
    }
}
