namespace Brivelin.CyNcStruct
{
    using System;
    using System.Runtime.Serialization;
    using Brivelin.CyNcStruct.Solids;
    using Brivelin.CyMath;
    using Brivelin.CySolid;
    using Brivelin.PrilaZo;

    /// <summary>
    /// Knoten des NC-Baumes: hält Solids und Kindknoten (Clients). Die Solids eines Knotens werden
    /// zu einem Solid vereinigt; die Solids der Kinder werden mit ihrer boolschen Operation
    /// daran verknüpft, außer eAddNode-Kindern, die ihr Solid behalten.
    /// </summary>
    [Serializable]
    public partial class NcNode : NcBaseNode
    {
        #region Constructor

        /// <summary>
        /// Knoten ohne Vater.
        /// </summary>
        public NcNode()
            : base((NcBaseNode)null)
        {
        }

        /// <summary>
        /// Wurzelknoten eines Baumes: der Vater ist der Baum selbst.
        /// </summary>
        /// <param name="tree">Der Baum.</param>
        public NcNode(NcBaseTree tree)
            : base((NcBaseNode)null)
        {
            mParentObj = tree;
        }

        /// <summary>
        /// Knoten unter einem Vaterknoten. Er wird nicht in dessen Clients eingetragen.
        /// </summary>
        /// <param name="parent">Vaterknoten.</param>
        public NcNode(NcNode parent)
            : base(parent)
        {
        }

        /// <remarks>
        /// Wird beim Casting von einer Datei aufgerufen (DeSerialisieren)
        /// </remarks>
        protected NcNode(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        #endregion Constructor

        #region Properties

        /// <summary>
        /// Die Solids dieses Knotens; der erste ist das äußere Solid.
        /// </summary>
        public NcBaseObjCollection Solids
        {
            get { return this.mSolids; }
        }

        public int ClientCount
        {
            get { return this.mClients.Count; }
        }

        public int SolidCount
        {
            get { return this.mSolids.Count; }
        }

        /// <returns>Kindknoten an index, oder null.</returns>
        public NcNode GetClient(int index)
        {
            return this.GetClientNode(index);
        }

        #endregion Properties

        #region Clone

        /// <summary>
        /// Tiefe Kopie mit Solids und Kindknoten; die Kopie hängt an parentObj, wird dort aber
        /// nicht eingetragen.
        /// </summary>
        public override NcBaseObj Clone(Object parentObj)
        {
            NcNode clone;
            if (parentObj is NcNode)
                clone = new NcNode((NcNode)parentObj);
            else if (parentObj is NcBaseTree)
                clone = new NcNode((NcBaseTree)parentObj);
            else
                throw new BaseNotSupportedException(StringTable.Get(739));

            clone.Copy(this);
            foreach (NcBaseObj s in this.mSolids)
            {
                int k = clone.mSolids.Add(s.Clone(clone));
            }
            foreach (NcBaseObj c in this.mClients)
            {
                int k = clone.mClients.Add(c.Clone(clone));
            }
            return clone;
        }

        /// <summary>
        /// Deep copy of the node in a tree of its own (a beam's or joint's node taken over by a
        /// copy of its properties).
        /// </summary>
        public NcBaseObj Clone()
        {
            return new NcTree().Root.InsertBough(this);
        }

        /// <summary>
        /// Hängt eine Kopie von bough (mit allen Kindern) als Kind an diesen Knoten.
        /// </summary>
        /// <returns>Die eingefügte Kopie, oder null.</returns>
        public NcNode InsertBough(NcNode bough)
        {
            try
            {
                NcNode clone = bough.Clone(this) as NcNode;
                if (clone == null) return null;
                int k = this.mClients.Add(clone);
                return clone;
            }
            catch (Exception LogE)
            {
                Logging.Log(this, LogE.StackTrace);
            }
            return null;
        }

        /// <summary>
        /// Hängt den Knoten selbst (ohne Kopie) als Kind an diesen Knoten.
        /// </summary>
        /// <returns>Der eingehängte Knoten.</returns>
        public NcNode AddClient(NcNode client)
        {
            client.mParentObj = this;
            int k = this.mClients.Add(client);
            return client;
        }

        #endregion Clone

        #region Compute

        /// <summary>
        /// Werte der Bewegungen neu berechnen und daraus die lokale Matrix.
        /// </summary>
        internal bool ComputePosAndRot()
        {
            bool ok = this.ComputeMovements();
            this.mMatrix = null;
            this.ComputeLocalMatrix();
            return ok;
        }

        /// <summary>
        /// Parameter und Bewegungen dieses Knotens, seiner Solids und aller Kinder berechnen
        /// (von oben nach unten, da die Kinder die Parameter des Vaters lesen), samt lokaler
        /// Matrizen.
        /// </summary>
        /// <returns>false, wenn eine Berechnung fehlschlug.</returns>
        public bool ComputeMovementsAndParameter()
        {
            bool ok = this.ComputeParameterAndMovements();
            this.mMatrix = null;
            this.ComputeLocalMatrix();

            foreach (NcBaseSolid s in this.mSolids)
            {
                if (!s.ComputeParameterAndMovements()) ok = false;
                s.ComputeLocalMatrix();
            }
            foreach (NcNode c in this.mClients)
            {
                if (!c.ComputeMovementsAndParameter()) ok = false;
            }
            return ok;
        }

        /// <summary>
        /// Alle Solidobjekte dieses Knotens, seiner Solids und aller Kinder freigeben.
        /// </summary>
        internal void InitAllSolidObjects()
        {
            foreach (NcBaseSolid s in this.mSolids)
            {
                if (s.SolidObject != null) s.SolidObject.Dispose();
                s.SolidObject = null;
            }
            if (this.mSolid != null) this.mSolid.Dispose();
            this.mSolid = null;

            foreach (NcNode c in this.mClients)
            {
                c.InitAllSolidObjects();
            }
        }

        /// <summary>
        /// Solids erzeugen, erst die der Kinder, dann die eigenen: die eigenen werden zu einem
        /// vereinigt (oder vom Querverweis übernommen), dann werden die Kinder-Solids mit ihrer
        /// boolschen Operation verknüpft.
        /// </summary>
        /// <returns>false, wenn ein Solid nicht erzeugt werden konnte.</returns>
        internal bool ComputeSolidObjs()
        {
            bool ok = true;
            try
            {
                foreach (NcNode c in this.mClients)
                {
                    if (!c.ComputeSolidObjs()) ok = false;
                }

                if (this.GetGenLevel() == eNcGenLevelType.eSolidsNoGenerate) return ok;

                if (this.CrossReference != null)
                {
                    if (!this.TakeSolidOfCrossReference()) ok = false;
                }
                else
                {
                    foreach (NcBaseSolid s in this.mSolids)
                    {
                        if (!s.ConstructSolidGeometry()) ok = false;
                    }
                    this.UniteSolids();
                }

                // Kinder verknüpfen
                if (this.mSolid != null)
                {
                    foreach (NcNode c in this.mClients)
                    {
                        if (c.SolidObject == null || c.BooleanOperation == eBooleanOperation.eAddNode) continue;
                        if (!this.CombineSolid(c)) ok = false;
                    }
                }
            }
            catch (Exception LogE)
            {
                Logging.Log(this, LogE.StackTrace);
                return false;
            }
            return ok;
        }

        /// <summary>
        /// Übernimmt eine Kopie des Solids des Querverweises (im Ursprung gebaut) und legt sie mit
        /// der eigenen Globalmatrix ab.
        /// </summary>
        private bool TakeSolidOfCrossReference()
        {
            SolidObj refSolid = this.CrossReference.SolidObject;
            if (refSolid == null || refSolid.mCySolid == null) return false;

            int cnt;
            Matrix34 globMatrix = this.ComputeGlobalMatrix(out cnt);
            Solid solid = new Solid(refSolid.mCySolid);
            solid.Transform(new Matrix4(globMatrix));
            this.mSolid = new SolidObj(globMatrix, this, solid, null);
            return this.MirrorSolid(cnt);
        }

        #endregion Compute

        #region Compare

        /// <summary>
        /// Gleichwertig, wenn Typ, Name, Parameter, Vergleichsattribute, Solids und Kinder (samt
        /// deren Bewegungen) innerhalb von accuracy übereinstimmen. Die eigenen Bewegungen werden
        /// nur mit withMovements verglichen, denn sie sind es, die gleiche Teile unterscheiden.
        /// </summary>
        internal bool IsEquivalentTo(NcNode other, double accuracy, bool withMovements)
        {
            if (other == null) return false;
            if (this.mTyp != other.mTyp) return false;
            if (string.Compare(this.mName, other.mName) != 0) return false;
            if (this.mBoolOp != other.mBoolOp) return false;
            if (!this.CompareParameter(other, accuracy)) return false;
            if (!this.CompareParameter(other)) return false;
            if (withMovements && !this.CompareMovements(other, accuracy)) return false;

            if (this.mSolids.Count != other.mSolids.Count) return false;
            for (int i = 0; i < this.mSolids.Count; i++)
            {
                NcBaseSolid a = (NcBaseSolid)this.mSolids[i];
                NcBaseSolid b = (NcBaseSolid)other.mSolids[i];
                if (a.GetType() != b.GetType()) return false;
                if (a.BooleanOperation != b.BooleanOperation) return false;
                if (!a.CompareParameter(b, accuracy)) return false;
                if (!a.CompareMovements(b, accuracy)) return false;
            }

            if (this.mClients.Count != other.mClients.Count) return false;
            for (int i = 0; i < this.mClients.Count; i++)
            {
                NcNode a = this.mClients[i] as NcNode;
                NcNode b = other.mClients[i] as NcNode;
                if (a == null || b == null) return false;
                if (!a.IsEquivalentTo(b, accuracy, true)) return false;
            }
            return true;
        }

        #endregion Compare
    }
}
