using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Ableitungsbasis für alle Objekte der Struktur.
    /// </summary>
    [Serializable]
    public class NcBaseObj : ISerializable
    {
        /// <summary>
        /// Elternknoten. Es ist auch möglich, direkt auf den Baum zu ziehen.
        /// Somit ist der Elternknoten direkt der Baum.
        /// </summary>
        internal Object mParentObj = null;

        #region protected Attribute
        /// <summary>
        /// Die globale Globalmatrix unter Berücksichtigung der Parameter.
        /// </summary>
        protected Matrix34 mMatrix;
        /// <summary>
        ///Anzahl der Spiegelungen in der Globalmatrix. Default ist null. 
        ///Eine ungerade Zahl vereinbart Rechts und Links.
        /// </summary>
        protected int mCntMirrows = 0;

        /// <summary>
        /// Liste aller Bewegungen.
        /// </summary>
        protected NcMovementCollection mMovements = new NcMovementCollection();
        /// <summary>
        /// Liste aller Parameter.
        /// </summary>
        protected NcParaCollection mParameter = new NcParaCollection();

        /// <summary>
        /// Name des NC-Knoten.
        /// </summary>
        protected String mName = "";
        /// <summary>
        /// Materialzuordnung.
        /// </summary>
        protected int mMatID = 1;

        /// <summary>
        /// Objekttyp.
        /// </summary>
        protected int mTyp = -1;
        #endregion

        /// <summary>
        /// Objekttypen einer anderen Version, die 006 liest: Polyline ist der Markierungsknoten
        /// (Typ 600), dessen Solids SolidLine-Linienzüge sind.
        /// </summary>
        public enum etBaseType
        {
            Polyline = 600
        }

        /// <summary>
        /// Erstellen eines Objektes mit Bezug zum Knoten bzw. Baum.
        /// ACHTUNG! Niemals direkt benutzen. 
        /// nur bei Ableitungen von dieser Klasse (z.B. NcNode, Solid) im Ctor angeben.
        /// </summary>
        /// <param name="parent">Vater Objekt.</param>
        protected NcBaseObj(NcBaseTree parent)
        {
            // mParentObj holds either the tree or a node, so code that walks upward must test the
            // type at every step.
            mParentObj = parent;
        }

        /// <summary>
        /// Erstellen eines Objektes mit Bezug zum Knoten bzw. Baum.
        /// ACHTUNG! Niemals direkt benutzen. 
        /// nur bei Ableitungen von dieser Klasse (z.B. NcNode, Solid) im Ctor angeben.
        /// </summary>
        /// <param name="parent">Vater Objekt.</param>
        protected NcBaseObj(NcBaseObj parent)
        {
            // A node parent is the usual case; only the root node hangs directly on the tree.
            mParentObj = parent;
        }

        #region Serialization
        // Deserialization ctor
        /// <summary>
        /// Erstellen eines Objektes mit Bezug zum Knoten bzw. Baum.
        /// </summary>
        /// <param name="info">Serialisierungsinformation.</param>
        /// <param name="context">Streaming Context.</param>
        protected NcBaseObj(SerializationInfo info, StreamingContext context)
        {
            // Only name, type, parameters and movements are restored. mMatrix, mCntMirrows and
            // mMatID keep their field defaults (null, 0, 1), so the matrix is recomputed on the
            // first access to Matrix.
            mName = (String)info.GetValue(StringTable.Get(315), typeof(String));
            mTyp = (int)info.GetValue(StringTable.Get(415), typeof(int));

            // These replace the empty collections created by the field initializers.
            mParameter = (NcParaCollection)info.GetValue(StringTable.Get(422), typeof(NcParaCollection));
            mMovements = (NcMovementCollection)info.GetValue(StringTable.Get(431), typeof(NcMovementCollection));
        }

        #endregion

        /// <summary>
        /// Destruktor.
        /// </summary>
        public virtual void Dispose()
        {
            // Only the lists are emptied; mMatrix and the parent link stay as they were.
            mMovements.Clear();
            mParameter.Clear();
        }

        /// <summary>
        /// Kopieren des Objektes.
        /// </summary>
        /// <param name="src">Quelle.</param>
        protected virtual void Copy(NcBaseObj src)
        {
            // Kopieren der Werte:
            if (src.mMatrix != null)
                this.mMatrix = (Matrix34)src.mMatrix.Clone();
            // If the source has no matrix, this object keeps its own matrix, but the mirror count
            // is still taken over from the source.
            this.mCntMirrows = src.mCntMirrows;

            // Kopieren der Listen:
            if (src.mMovements != null)
            {
                // A new list is built, so the copy never shares its movement list with the source;
                // each entry is cloned on its own.
                this.mMovements = new NcMovementCollection();
                foreach (NcMovementBase m in src.mMovements)
                {
                    // Clone on the base movement class returns null, so only entries of derived
                    // movement types give real copies.
                    this.mMovements.Add(m.Clone());
                }
            }
            // Parameters are copied into a fresh list in the same order, which keeps index-based
            // access and CompareParameter working on the copy.
            if (src.mParameter != null)
            {
                this.mParameter = new NcParaCollection();
                foreach (NcPara m in src.mParameter)
                {
                    this.mParameter.Add(m.Clone());
                }
            }
            // The parent link is not copied; the clone keeps the parent it was constructed with.
            this.mName = src.mName;
            this.mMatID = src.mMatID;
            this.mTyp = src.mTyp;
        }

        #region ISerializable Members

        /// <summary>
        ///  Serialzisierung.
        /// </summary>
        /// <param name="info">Serialisierungsinformation.</param>
        /// <param name="context">Streaming Context.</param>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // These keys have to match the ones the deserialization constructor reads.
            info.AddValue(StringTable.Get(315), this.mName);
            info.AddValue(StringTable.Get(415), this.mTyp);

            // Each collection must itself be serializable, because it is stored as a single value.
            info.AddValue(StringTable.Get(422), this.mParameter);
            info.AddValue(StringTable.Get(431), this.mMovements);
        }

        #endregion

        /// <summary>
        /// Materialrelevante ID.
        /// </summary>
        public int MaterialID
        {
            get
            {
                return (this.mMatID);
            }
            set
            {
                this.mMatID = value;
            }
        }

        /// <summary>
        /// Name des Objektes.
        /// </summary>
        public String Name
        {
            get
            {
                return (this.mName);
            }
            set
            {
                this.mName = value;
            }
        }

        /// <summary>
        /// ID des NC-Node
        /// </summary>
        public int Id
        {
            get
            {
                // Always -1 at this level; no id is stored here.
                return (-1);
            }
        }
        /// <summary>
        /// Objekt Typ.
        /// </summary>
        public int Typ
        {
            get
            {
                return (this.mTyp);
            }
            set
            {
                this.mTyp = value;
            }
        }

        /// <summary>
        /// Die aktuelle Globalematrix.
        /// </summary>
        public Matrix34 Matrix
        {
            get
            {
                // mMatrix is only filled lazily. The call below runs ComputeLocalMatrix for this
                // node and its ancestors, and that is what assigns mMatrix.
                if (null == mMatrix)
                {
                    this.ComputeGlobalMatrix();
                    // Fall es tats#chlich einmal auf null laufen sollte.
                    if (null == this.mMatrix)
                        this.mMatrix = new Matrix34();
                }
                // A node without movements still yields an identity matrix here, never null.
                return (mMatrix);
            }
        }

        /// <summary>
        /// Die Liste der Parameter.
        /// </summary>
        public NcParaCollection Parameter
        {
            get
            {
                return (this.mParameter);
            }
        }

        /// <summary>
        /// Die Liste der Bewegungen.
        /// </summary>
        public NcMovementCollection Movements
        {
            get
            {
                return (this.mMovements);
            }
        }

        /// <summary>
        /// NcBaseObj Ableitungen müssen darauf achten, daß das immer auf den KnotenBaseObj, bzw. Baum zeigt.
        /// </summary>
        public NcBaseObj ParentBaseObj
        {
            get
            {
                return (this.mParentObj as NcBaseObj);
            }
        }

        /// <summary>
        /// Elternbaum des Objektes.
        /// </summary>
        /// <returns>Elternbaum des Objektes.</returns>
		public NcBaseTree GetParentTree()
        {
            // Erstrecht den uppermost soll es der Baum sein und nicht der Root Knoten!!!
            NcBaseObj node = this;
            // Stops as soon as the parent is no longer a node. The loop returns the tree directly
            // when a parent is a tree, and returns null when the chain ends at neither.
            while ((node.mParentObj as NcBaseObj) != null)
            {
                if (node.mParentObj is NcBaseTree)
                    return node.mParentObj as NcBaseTree;
                node = node.mParentObj as NcBaseObj;
            }

            // Reached when this object's own parent is not a node. The result is the tree, or null
            // if the parent is something else.
            return node.mParentObj as NcBaseTree;
        }

        /// <summary>
        /// Berechnung der Globalmatrix für diesen Knoten.
        /// </summary>
        /// <returns>Die Globalmatrix.</returns>
        public Matrix34 ComputeGlobalMatrix()
        {
            int cnt = 0;
            return (this.ComputeGlobalMatrix(out cnt));
        }
        /// <summary>
        /// Berechnung der Globalmatrix für diesen Knoten.
        /// </summary>
        /// <param name="cntMirrow">Anzahl der Spiegelelemente.</param>
        /// <returns>Die Globalmatrix.</returns>
        public Matrix34 ComputeGlobalMatrix(out int cntMirrow)
        {
            // The mirror count is summed over the whole chain, and only its parity matters to the
            // callers.
            cntMirrow = 0;
            try
            {
                Matrix34 global = new Matrix34();

                NcBaseObj node = this;
                // The loop stops at the node whose parent is the tree, so the root node's own
                // matrix is never multiplied in.
                while (node.mParentObj is NcBaseObj)
                {
                    if (node.mMatrix == null)
                    {
                        // Local matrices are computed on demand and cached in mMatrix. A stale
                        // cache is therefore not refreshed here.
                        node.ComputeLocalMatrix();
                    }

                    // A node without movements keeps a null matrix and contributes neither a
                    // transform nor mirrors.
                    if (node.mMatrix != null)
                    {
                        // Multiplication runs from this node upward: this * parent * grandparent,
                        // and so on.
                        global = (global * node.mMatrix);
                        cntMirrow += node.mCntMirrows;
                    }

                    node = (node.mParentObj as NcBaseObj);
                }

                return global;
            }
            catch
            {
                // Any failure gives null, so callers have to handle a missing matrix.
                return null;
            }
        }

        /// <summary>
        /// Liefert den Wert des Parameters mit Namen name als double
        /// Ist der Parameter nicht vorhanden, wird eine Exception geworfen
        /// </summary>
        /// <param name="name">Name des Parameters.</param>
        /// <returns>Liefert den Wert des Parameters mit Namen name als double</returns>
		public double GetParaDouble(string name)
        {
            try
            {
                // An unknown name makes para null, and the dereference below throws. That error is
                // caught and rethrown with the name.
                NcPara para = mParameter.Find(name);
                // Only the numeric value is read; any text expression of the parameter is ignored
                // here.
                return para.mVal.dVal;
            }
            catch (Exception ex)
            {
                // Only the stack trace is logged. The thrown exception does not carry the inner
                // exception.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                throw new Exception(StringTable.Get(440) + name);
            }
        }

        /// <summary>
        /// Setzt den Wert des Parameters mit Namen name als double
        /// Ist der Parameter nicht vorhanden, wird eine Exception geworfen
        /// </summary>
        /// <param name="name">Name des Parameters.</param>
        /// <param name="val">Wert des Parameters.</param>
		public void SetParaDouble(string name, double val)
        {
            try
            {
                NcPara para = mParameter.Find(name);
                // The text is cleared so that the parameter holds only this number afterwards.
                para.mVal.dVal = val;
                para.mVal.cVal = "";
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                throw new Exception(StringTable.Get(533) + name);
            }
        }

        /// <summary>
        /// Liefert den Wert des Parameters mit Index als double
        /// Ist der Parameter nicht vorhanden, wird eine Exception geworfen
        /// </summary>
        /// <param name="index">Index des Parameters.</param>
        /// <returns>Liefert den Wert des Parameters mit Index als double</returns>
		public double GetParaDouble(int index)
        {
            try
            {
                // An index out of range is turned into the same generic exception as an unknown
                // name.
                return (this.mParameter[index].mVal.dVal);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                throw new Exception(StringTable.Get(624) + index.ToString());
            }
        }

        
        /// <summary>
        /// Compare Parameters.
        /// </summary>
        /// <param name="objB">Objektbasis zum Vergleichen.</param>
        /// <returns>true bei Erfolg.</returns>
        internal virtual bool CompareParameter(NcBaseObj objB)
        {
            // This overload ignores its argument and always reports a match.
            return true;
        }

        /// <summary>
        /// Vergleicht Parameter.
        /// </summary>
        /// <param name="objB">Objektbasis zum Vergleichen.</param>
        /// <param name="accuracy">Genauigkeit.</param>
        /// <returns>true bei Erfolg.</returns>
        internal virtual bool CompareParameter(NcBaseObj objB, double accuracy)
        {
            // Parameters are compared by position, so the same values in a different order count
            // as different.
            if (this.mParameter.Count != objB.mParameter.Count)
                return (false);

            for (int i = 0; i < this.mParameter.Count; i++)
            {
                // Only the numeric values are compared, each within plus or minus accuracy. For
                // example, 1.0 and 1.0005 match with accuracy 0.001.
                if (Util.Abs((double)this.mParameter[i].mVal.dVal - (double)objB.mParameter[i].mVal.dVal) > accuracy)
                    return (false);
            }
            return (true);
        }

        /// <summary>
        /// Vergleicht Movements.
        /// </summary>
        /// <param name="objB">Objektbasis zum Vergleichen.</param>
        /// <param name="accuracy">Genauigkeit.</param>
        /// <returns>true bei Erfolg.</returns>
        internal bool CompareMovements(NcBaseObj objB, double accuracy)
        {
            // Movements are compared by position, so the order of movements matters.
            if (this.mMovements.Count != objB.mMovements.Count)
                return (false);

            NcMovementBase mVb1 = null, mVb2 = null;
            for (int i = 0; i < this.mMovements.Count; i++)
            {
                mVb1 = (NcMovementBase)this.mMovements[i];
                mVb2 = (NcMovementBase)objB.Movements[i];
                // Both translations and rotations of either unit return type 2 or 1 here. A degree
                // rotation and a radian rotation therefore count as the same type.
                if (mVb1.Typ != mVb2.Typ)
                    return (false);
                // Values are compared after ComputeValues, so degree rotations are compared in
                // radians.
                if (Util.Abs(mVb1.dValX - mVb2.dValX) > accuracy) return (false);
                if (Util.Abs(mVb1.dValY - mVb2.dValY) > accuracy) return (false);
                if (Util.Abs(mVb1.dValZ - mVb2.dValZ) > accuracy) return (false);
            }
            return (true);
        }

        /// <summary>
        /// Klonen des Objektes.
        /// </summary>
        /// <param name="parentObj">Elternobjekt. Es muß sich hierbei um den Baum oder Knoten handeln.</param>
        /// <returns>Kopie von diesem Objekt.</returns>
        public virtual NcBaseObj Clone(Object parentObj)
        {
            // The tree test comes second. NcBaseTree does not derive from NcBaseObj, so the order
            // of the two branches does not change the result.
            NcBaseObj clone = null;
            // Parent ist Node bzw. Baum:
            if (parentObj is NcBaseObj)
            {
                clone = new NcBaseObj((NcBaseObj)parentObj);
                clone.Copy(this);
            }
            else if (parentObj is NcBaseTree)
            {
                clone = new NcBaseObj((NcBaseTree)parentObj);
                clone.Copy(this);
            }
            else
            {
                // Any other parent type, including null, is rejected.
                throw new BaseNotSupportedException(StringTable.Get(739));
            }
            return (clone);
        }

        /// <summary>
        /// Berechnet die Bewegungen.
        /// Lokale Parameter oder Bewegungen orientieren sich am Vater Objekt.
        /// </summary>
        /// <returns>true bei Erfolg.</returns>
        internal bool ComputeMovements()
        {
            // Failures are swallowed and reported only as false.
            try
            {
                // Den für den Zugriff auf lokale Parameter benötigen wir den Elternknoten:
                NcBaseObj parentObj = this.mParentObj as NcBaseObj;

                // For a node that sits directly on the tree, parentParaList stays null.
                NcParaCollection parentParaList = null;
                if (parentObj != null)
                    parentParaList = parentObj.Parameter;

                foreach (NcMovementBase mB in this.mMovements)
                    mB.ComputeValues(this, parentParaList);

                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Berechnung der Parameter und Bewegungen.
        /// </summary>
        /// <returns>True bei Erfolg.</returns>
		internal virtual bool ComputeParameterAndMovements()
        {
            // Returns false on the first exception, so entries after the failing one remain
            // uncomputed.
            try
            {
                // Den für den Zugriff auf lokale Parameter benötigen wir den Elternknoten:
                NcBaseObj parentObj = this.mParentObj as NcBaseObj;

                // Local parameters are resolved against the parent's list, not against this node's
                // own list.
                NcParaCollection parentParaList = null;
                if (parentObj != null)
                    parentParaList = parentObj.Parameter;

                //Zuerst die Parameter
                foreach (NcPara pB in this.mParameter)
                    pB.ComputeValues(this, parentParaList);

                //Danach die Bewegungen
                foreach (NcMovementBase mB in this.mMovements)
                    mB.ComputeValues(this, parentParaList);

                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Berechnung der Lokalen Matrix abhängig von den Bewegungen.
        /// </summary>
        /// <param name="matrix">Die Lokalematrix.</param>
        /// <param name="cntMirrows">Anzahl der Spiegelelemente.</param>
		internal void ComputeLocalMatrix(out Matrix34 matrix, out int cntMirrows)
        {
            // Without movements the result stays null, not identity. ComputeGlobalMatrix relies on
            // this to skip the node.
            matrix = null;
            cntMirrows = 0;
            // If a movement throws, matrix keeps the product built up to that point and cntMirrows
            // the count up to that point.
            try
            {
                //Nur wenn Bewegungen vorhanden sind, wird eine Matrix erzeugt, ansonsten null
                if (this.mMovements.Count > 0)
                {
                    matrix = new Matrix34();
                    foreach (NcMovementBase mB in this.mMovements)
                    {
                        // Movements are applied in list order. Reordering them changes the result,
                        // because rotations and translations do not commute.
                        matrix = (matrix * mB.Matrix);
                        cntMirrows += mB.CntMirrows;
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Berechnung der Lokalen Matrix abhängig von den Bewegungen.
        /// </summary>
        internal virtual void ComputeLocalMatrix()
        {
            // Overwrites the cached matrix and the mirror count together, which keeps the two
            // consistent with each other.
            this.ComputeLocalMatrix(out this.mMatrix, out this.mCntMirrows);
        }
    }
}
