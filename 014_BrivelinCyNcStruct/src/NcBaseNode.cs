/*
 * A tree node that adds to NcBaseSolid a list of client nodes, a list of child solids, a named
 * attribute collection and a reference side (RefPageTyp) that places the node against its parent's
 * plank. ComputeLocalMatrix turns that side into a placement matrix, using the parent's first
 * solid and the parent's width and height parameters. UniteSolids merges the child solids'
 * geometry into this node's own solid through CombineSolid. GetRefPage combines a node's side with
 * that of an external-component parent into one resulting side. Serialization stores the solids,
 * clients, attributes, logical flag and side; Tag, CrossReference and the redundancy list are not
 * stored.
 */
namespace Brivelin.CyNcStruct
{
    using System;
    using System.Runtime.Serialization;
    using Brivelin.CyNcStruct.Solids;
    using Brivelin.CyMath;
    using Brivelin.PrilaZo;

	[Serializable]
    public class NcBaseNode : NcBaseSolid
    {
        #region Variables and Properties

        /// <summary>
        /// Child nodes; FindObjects recurses through them and casts each one to NcBaseNode.
        /// </summary>
        protected NcBaseObjCollection mClients = new NcBaseObjCollection();
        /// <summary>
        /// Child solids; ComputeLocalMatrix of a child node reads entry 0 as the parent's outer
        /// solid.
        /// </summary>
        protected NcBaseObjCollection mSolids = new NcBaseObjCollection();
        protected NcAttributeCollection mAtts = new NcAttributeCollection();
        protected bool mLogical;
        protected eRefPageTyp mRefpage = eRefPageTyp.eNULL;
        /// <summary>
        /// When set, UniteSolids returns at once without merging anything.
        /// </summary>
        protected NcBaseNode mCrossReference;
        /// <summary>
        /// Liste hinter allen SOLIDS-Ids-Namen, die am Ende redundant sind
        /// </summary>
        internal NcBaseObjCollection mRedundancyParentList;
        protected object mTag;

        /// <summary>
        /// Generischer Tag, fuer user-definierte Information
        /// </summary>
        public object Tag
        {
            get { return this.mTag; }
            set { this.mTag = value; }
        }

        /// <summary>
        /// Element ist ein logisches Element; kann Reverenzen auf Clients halten
        /// </summary>
        public bool Logical
        {
            get { return this.mLogical; }
        }

        public NcBaseObjCollection Clients
        {
            get { return this.mClients; }
        }

        public NcAttributeCollection Attributes
        {
            get { return this.mAtts; }
        }

        public eRefPageTyp RefPageTyp
        {
            get { return this.mRefpage; }
            set { this.mRefpage = value; }
        }

        public NcBaseObjCollection RedundancyParentList
        {
            get { return this.mRedundancyParentList; }
        }

        public int CountRedundancy
        {
            // Gives 0 while the redundancy list has not been created, which is also the state
            // after deserialization.
            get { if (mRedundancyParentList != null) return this.mRedundancyParentList.Count; else return 0; }
        }

        internal NcBaseNode CrossReference
        {
            get { return this.mCrossReference; }
            set { this.mCrossReference = value; }
        }

        #endregion Variables and Properties

        #region Constructor, Destructor, Dupl, Write, Read

        public NcBaseNode(NcBaseNode parent)
            : base(parent, null)
        {
        }

        #region Seralization

        /// <remarks>
        /// Wird beim Casting von einer Datei aufgerufen (DeSerialisieren)
        /// </remarks>
        protected NcBaseNode(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The keys must match those written in GetObjectData. Tag, CrossReference and the
            // redundancy list are left unset here.
            mSolids = (NcBaseObjCollection)info.GetValue("m_SolidsList", typeof(NcBaseObjCollection));
            mClients = (NcBaseObjCollection)info.GetValue("m_ClientList", typeof(NcBaseObjCollection));
            mAtts = (NcAttributeCollection)info.GetValue("m_NcAttCol", typeof(NcAttributeCollection));
            mLogical = (bool)info.GetValue("m_bLogical", typeof(bool));
            mRefpage = (eRefPageTyp)info.GetValue("m_PageTyp", typeof(eRefPageTyp));
        }

        /// <remarks>
        /// Wird beim Casting in eine Datei aufgerufen (Serialisieren)
        /// </remarks>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("m_SolidsList", this.mSolids);
            info.AddValue("m_ClientList", this.mClients);
            info.AddValue("m_NcAttCol", this.mAtts);
            info.AddValue("m_bLogical", this.mLogical);
            info.AddValue("m_PageTyp", this.mRefpage);
        }
        #endregion Seralization

        #endregion Constructor, Destructor, Dupl, Write, Read

        #region Copy

        /// <remarks>
        /// Eigener Inhalt kopieren
        /// </remarks>
        protected override void Copy(NcBaseObj src)
        {
            // The base part is copied first, then the node fields. Clients and solids are not
            // copied. Attributes are cloned so that edits to the copy do not reach the source,
            // while Tag is shared as the same reference.
            base.Copy(src);
            NcBaseNode nSrc = src as NcBaseNode;
            if (nSrc != null)
            {
                this.mLogical = nSrc.mLogical;
                this.mRefpage = nSrc.mRefpage;
                this.mTag = nSrc.mTag;
                if (nSrc.mAtts != null)
                {
                    this.mAtts = nSrc.mAtts.Clone();
                }
            }
        }

        #endregion

        #region Get

        /// <summary>
        /// Returns the side to place this node by, taking a parent that is an external component
        /// into account.
        /// </summary>
        public eRefPageTyp GetRefPage()
        {
            NcBaseObj parentNode;

            // An external component itself always reports eCenter, whatever side it stores.
            if (this.mTyp == (int)NcTree.eNTyp.eExternalComponent) return eRefPageTyp.eCenter;

            parentNode = this.ParentBaseObj;
            // Without a parent node, or when the parent is not an external component, the node's
            // own stored side is used.
            if (parentNode is NcBaseNode == false) return this.mRefpage;
            if (parentNode.Typ != (int)NcTree.eNTyp.eExternalComponent) return this.mRefpage;

            // beide definiert ?
            int iParent = (int)((NcBaseNode)parentNode).mRefpage;
            // Only sides whose values lie in the range eLeft to eTop are combined; any other side
            // on either node returns the node's own side unchanged.
            if (iParent < (int)eRefPageTyp.eLeft || iParent > (int)eRefPageTyp.eTop) return this.mRefpage;

            int iChild = (int)this.mRefpage;
            if (iChild < (int)eRefPageTyp.eLeft || iChild > (int)eRefPageTyp.eTop) return this.mRefpage;

            // Gesamtdrehung
            iParent += iChild;
            if (iParent > (int)eRefPageTyp.eTop) iParent -= (int)eRefPageTyp.eTop;

            // By the case values, 1 maps to eLeft, 2 to eBottom, 3 to eRight and 4 to eTop; any
            // other result gives eNULL.
            switch (iParent)
            {
                case 1:
                    return eRefPageTyp.eLeft;
                case 2:
                    return eRefPageTyp.eBottom;
                case 3:
                    return eRefPageTyp.eRight;
                case 4:
                    return eRefPageTyp.eTop;
                default:
                    break;
            }
            return eRefPageTyp.eNULL;
        }

        #endregion Get

        #region GeneralSettings

        /// <summary>
        /// When the node has no solid yet, it takes over the incoming geometry under the incoming
        /// matrix, provided it is an add node or has no child solids. The incoming SolidObject is
        /// then cleared so the geometry has a single owner. If the node has no solid and neither
        /// condition holds, the method returns false without combining. If it already has a solid,
        /// the call goes to the base class. Any exception is logged with its stack trace and gives
        /// false.
        /// </summary>
        internal override bool CombineSolid(NcBaseSolid solid)
        {
            try
            {
                if (mSolid == null)
                {
                    // 1. Solid dieses Nodes
                    // AddNode ist Rootnode; mSolids muessen leer bleiben, da node.mCySolid = null;
                    if (mBoolOp == eBooleanOperation.eAddNode || mSolids.Count < 1)
                    {
                        mSolid = new SolidObj(solid.Matrix, this, solid.SolidObject.mCySolid, null);
                        solid.SolidObject = null;
                        return true;
                    }
                }

                else
                    return base.CombineSolid(solid);
            }

            catch (Exception LogE)
            {
                Logging.Log(this, LogE.StackTrace);
            }
            return false;
        }

        internal eRefPageTyp GetRefPageTyp(bool calculated)
        {
            // With calculated false, the stored side is returned; otherwise the side combined with
            // the parent's by GetRefPage.
            if (calculated == false)
            {
                return this.mRefpage;
            }
            else
            {
                return this.GetRefPage();
            }
        }

        internal bool IsInFilter(NcNodeFilterCollection filter)
        {
            // A null filter means no filtering, so every node passes.
            if (filter == null) return true;
            return filter.IsIn(this);
        }

        internal NcNode GetClientNode(int index)
        {
            // Any failure in the lookup, such as an index out of range, is swallowed and gives
            // null, as does a client that is not an NcNode.
            try
            {
                return this.mClients[index] as NcNode;
            }
            catch
            {
            }
            return null;
        }

        internal NcBaseSolid GetSolid(int index)  // Child-Node collect Solids
        {
            // As with GetClientNode, a failed lookup or an entry that is not an NcBaseSolid gives
            // null.
            try
            {
                return this.mSolids[index] as NcBaseSolid;
            }
            catch
            {
            }
            return null;
        }

        internal static Matrix34 GetRefPageMatrix(eRefPageTyp RefPageTyp, Vector3 mV, double iPlankWidth, double iPlankHeight)
        {
            // Left and right are shifted along y by half the plank width, in opposite directions,
            // and bottom and top along z by half the plank height. Front and back are translated
            // only along x. For example, eBottom with mV.z of 0.2 and a height of 0.1 translates
            // to z 0.15. Any other side gets a new default Matrix34.
            Matrix34 iMatrix = null;

            switch (RefPageTyp)
            {
                case eRefPageTyp.eLeft:
                    iMatrix = Matrix34.RotationX(0, -1) *
                        Matrix34.Translation(0, mV.y + 0.5 * iPlankWidth, mV.z);
                    break;

                case eRefPageTyp.eBottom:
                    iMatrix = Matrix34.Translation(0, mV.y, mV.z - 0.5 * iPlankHeight);
                    break;

                case eRefPageTyp.eRight:
                    iMatrix = Matrix34.RotationX(0, 1) *
                        Matrix34.Translation(0, mV.y - 0.5 * iPlankWidth, mV.z);
                    break;

                case eRefPageTyp.eTop:
                    iMatrix = Matrix34.RotationX(-1, 0) *
                        Matrix34.Translation(0, mV.y, mV.z + 0.5 * iPlankHeight);
                    break;

                case eRefPageTyp.eFront:
                    iMatrix = Matrix34.RotationX(0, -1) * Matrix34.RotationZ(0, -1) *
                        Matrix34.Translation(mV.x, 0, 0);
                    break;

                case eRefPageTyp.eBack:
                    iMatrix = Matrix34.RotationX(0, -1) * Matrix34.RotationZ(0, 1) *
                        Matrix34.Translation(mV.x, 0, 0);
                    break;

                default:
                    iMatrix = new Matrix34();
                    break;
            }
            return iMatrix;
        }
        #endregion Get

        #region Calculate Objects

        internal override void ComputeLocalMatrix()
        {
            double iPlankWidth, iPlankHeight;
            Vector3 iV;
            NcBaseNode parent;

            try
            {
                // The base matrix is computed first; the reference-side placement below is
                // multiplied onto it.
                base.ComputeLocalMatrix();

                if (mRefpage != eRefPageTyp.eNULL)
                {
                    parent = mParentObj as NcBaseNode;
                    // Each early return below leaves the node with only the base matrix.
                    if (parent == null) return;

                    // Richtige Lage zur Zeichnung; jeder beginnt mit Trasparans, und wird dann ins Koordinatsystems gedreht
                    if (parent.Typ == (int)NcTree.eNTyp.eExternalComponent)
                    {   // ParentNode ist KB-Node nimm dann den gleichen Ref.-Page-Typ wie der KB-Node
                        NcBaseNode itsParent = parent.mParentObj as NcBaseNode;
                        if (itsParent != null) parent = itsParent;
                    }

                    NcBaseSolid pSolid = parent.GetSolid(0); // nur erstes Solid des Parent-Nodes ist das outer Solid
                    if (pSolid == null) return;

                    // At least three parameters are needed, because index 1 is read as the plank
                    // width and index 2 as the height.
                    if (parent.Parameter.Count < 3) return;
                    iPlankWidth = parent.Parameter[1].mVal.dVal;
                    iPlankHeight = parent.Parameter[2].mVal.dVal;

                    // Only y and z of the parent's outer solid origin are used; x stays at its
                    // initial value, so the front and back translations get that value rather than
                    // the parent's x.
                    iV = new Vector3();
                    if (pSolid.Matrix != null)
                    {
                        iV.y = pSolid.Matrix.Origin.y;
                        iV.z = pSolid.Matrix.Origin.z;
                    }
                    if (mMatrix == null)
                        mMatrix = GetRefPageMatrix(mRefpage, iV, iPlankWidth, iPlankHeight);
                    else
                        mMatrix *= GetRefPageMatrix(mRefpage, iV, iPlankWidth, iPlankHeight);
                }
            }

            catch (Exception LogE)
            {
                // An exception is logged and leaves mMatrix in whatever state it had reached.
                Logging.Log(this, LogE.StackTrace);
            }
        }

        /// <summary>
        /// generated level of an solidNode, taken from the generating level filter
        /// </summary>
        /// <returns>generated level of an solidNode</returns>
        internal eNcGenLevelType GetGenLevel()
        {
            // Looks this node up in the static placing filter. Only eSolidsNoGenerate from the
            // matching entry's NcGenLevelElement tag is passed on. Every other case gives eSUB,
            // including no filter, no matching entry, a tag of another type, or eChangeParameter.
            if (NcTree.mPlacingFilter != null)
            {
                NcNodeFilterBase filterBase = NcTree.mPlacingFilter.FindEntry(this);
                if (filterBase != null)
                {
                    NcGenLevelElement gle = filterBase.Tag as NcGenLevelElement;
                    if (gle != null)
                    {
                        switch (gle.genType)
                        {
                            case eNcGenLevelType.eChangeParameter:
                                break;

                            case eNcGenLevelType.eSolidsNoGenerate:
                                return eNcGenLevelType.eSolidsNoGenerate;

                            default:
                                break;
                        }
                    }
                }
            }
            return eNcGenLevelType.eSUB;
        }

        /// <summary>
        /// addSolid; weil alle haengen bleibt am Schluss nur noch ein Solid übrig
        /// </summary>
        internal bool UniteSolids()  // UnlayeredSolid
        {
            // Cross-referenced nodes and nodes marked eSolidsNoGenerate are skipped, but still
            // report success.
            if (this.CrossReference != null) return true;
            if (this.GetGenLevel() == eNcGenLevelType.eSolidsNoGenerate) return true;

            // Walks the child solids in order. The first one with geometry hands its SolidObject
            // straight over; later ones go through CombineSolid. Each child's geometry is cleared
            // once it has been taken, so nothing is merged twice. The method always returns true.
            for (int k = 0; k < mSolids.Count; k++)
            {
                NcBaseSolid pc = mSolids[k] as NcBaseSolid;

                // cyCSolid-LeftElement muss nicht weitergegeben werden,
                // weil das wird im vorangegangenen Rightelement schon verbraucht wird. 
                // Und im ersten Element existiert kein linkes
                if (pc != null && pc.SolidObject != null)
                {
                    // Links in das erste
                    if (SolidObject == null)
                    {
                        SolidObject = pc.SolidObject;
                        pc.SolidObject = null;
                    }

                    else
                    {
                        // A failed combine leaves the child its geometry.
                        if (CombineSolid(pc))
                        {
                            pc.SolidObject = null;
                        }
                    }
                }
            }
            return true;
        }

        #endregion

        #region compare

        /// <remarks>
        /// Compare nur mIsForCompare-Att
        /// </remarks>
        internal override bool CompareParameter(NcBaseObj obj)
        {
            // Compares only attributes flagged for comparison on both nodes, with values matched
            // ignoring case. For example, Color "Red" matches Color "RED". Attributes missing on
            // this node or not flagged here are ignored, so nodes with no common flagged names
            // compare equal. An obj that is not an NcBaseNode also gives true.
            if (obj is NcBaseNode)
            {
                NcBaseNode bNodeCheck = (NcBaseNode)obj;

                foreach (NcAttribute att in bNodeCheck.mAtts)
                {
                    if (att.mIsForCompare)
                    {
                        NcAttribute testAtt = mAtts.Find(att.mName);
                        if (testAtt != null && testAtt.mIsForCompare)
                        {
                            if (string.Compare(testAtt.mVal, att.mVal, true) != 0)
                            {
                                return false;
                            }
                        }
                    }
                }
            }
            return true;
        }

        #endregion compare

        #region Dyn

        /// <summary>
        /// Disposes each child solid; clients are not disposed here.
        /// </summary>
        public override void Dispose()
        {
            foreach (NcBaseSolid pObj in mSolids)
            {
                pObj.Dispose();
            }
        }

        /// <summary>
        /// Appends to the caller's list without clearing it. Only objects whose exact type equals
        /// objType are added, so subclasses do not match. Clients are checked first, then solids;
        /// recursion then goes only through clients.
        /// </summary>
        public void FindObjects(ref NcBaseObjCollection objList, Type objType, bool recursive)
        {
            foreach (NcBaseObj o in Clients)
            {
                if (o.GetType() == objType)
                {
                    int k = objList.Add(o);
                }
            }

            foreach (NcBaseObj o in mSolids)
            {
                if (o.GetType() == objType)
                {
                    int k = objList.Add(o);
                }
            }

            if (recursive)
            {
                // Each client is cast to NcBaseNode here, so a client of any other type throws
                // InvalidCastException.
                foreach (NcBaseNode child in Clients)
                {
                    child.FindObjects(ref objList, objType, true);
                }
            }
        }

        /// <returns>valid Value assigned to name as Succeeded else empty string</returns>
        public string GetAttributeVal(string name)
        {
            // Returns "" for a missing attribute or a failed lookup. A found attribute whose value
            // is null returns null.
            try
            {
                NcAttribute att = this.mAtts.Find(name);
                if(att != null)
                    return att.mVal;
            }
            catch
            {
            }
            return "";
        }

        #endregion Dyn
    }
} // End Namespace
