using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Serialization;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;


namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
    #region ElementBase
	///<summary>
    /// Element logic, common base class
    ///</summary>
    [System.Serializable]
    public abstract class ElementBase : System.Runtime.Serialization.ISerializable, System.ICloneable, ICopyable<ElementBase>
	{
        ///<summary>Construction frame this element is attached to</summary>
        protected FrameBase parent;

        ///<summary>Global depth offset of solid from construction drawing plane</summary>
        protected double depthOffset;

        ///<summary>Index of <see cref="CySolid.Material"/> of frame side to the interior</summary>
        protected int matIndexInside;

        ///<summary>Index of <see cref="CySolid.Material"/> of frame side to the exterior</summary>
        protected int matIndexOutside;

        ///<summary>2D edge of frame at one side</summary>
        protected Line2 edge1;

        ///<summary>2D edge of frame at another side</summary>
        protected Line2 edge2;

        ///<summary>Profile of solid</summary>
        protected Profile profile;

        ///<summary>ID of profile</summary>
        private int profileID;


        #region Public constructors

        ///<summary>Constructor</summary>
        ///<param name="parentFrame">unique parent frame</param>
        ///<param name="defaultProfile">initial value of <see cref="Profile"/></param>
        public ElementBase(FrameBase parentFrame, Profile defaultProfile)
        {
            if (parentFrame == null)
            {
                throw new BaseArgumentNullException(Properties.Resources.IDS_ERROR_INVALID_FRAME);
            }

            parent = parentFrame;

            // init members
            depthOffset = (double)0;
            matIndexInside = 0;
            matIndexOutside = 0;

            edge1 = new Line2();
            edge2 = new Line2();

            profile = defaultProfile;
            profileID = parent.Parent.Profiles.IndexOfReference(profile);
        }

        ///<summary>Copy constructor</summary>
        ///<param name="srcInfo">source object</param>
        public ElementBase(ElementBase srcInfo)
        {
            // copy bar info
			if(srcInfo==null)
			{
				throw new BaseArgumentNullException(Brivelin.CyAEC.Properties.Resources.IDS_ERROR_INVALID_SOURCE);
			}
			
			edge1 = new Line2();
			edge2 = new Line2();
				
            srcInfo.copyValuesTo(this);
        }
        #endregion

        #region ISerializable Member
        ///<summary>de-Serialization constructor</summary>
        protected ElementBase(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            depthOffset = info.GetDouble("DepthOffset");
            matIndexInside = info.GetInt32("ColorIndexInside");
            matIndexOutside = info.GetInt32("ColorIndexOutside");
            edge1 = (Line2)info.GetValue("Edge1", typeof(Line2));
            edge2 = (Line2)info.GetValue("Edge2", typeof(Line2));
            profileID = info.GetInt32("ProfileID");
        }

        ///<summary>Copy values from source to destination object</summary>
        ///<param name="destination">the object this item is copied to</param>
        public void CopyValuesTo(ElementBase destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                // this is already equal to destination
                return;
            }

            destination.CopyValuesFrom(this);
        }

        ///<summary>Copy values from source to destination object</summary>
        ///<param name="source">a source object</param>
        public virtual void CopyValuesFrom(ElementBase source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            if (source == this)
            {
                // this is already equal to source
                return;
            }

            source.copyValuesTo(this);
        }

        ///<summary>Serialization method</summary>
        ///<param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> to populate with data</param>
        ///<param name="context">The destination (see <see cref="System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
        public virtual void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            info.AddValue("DepthOffset", this.depthOffset);
            info.AddValue("ColorIndexInside", this.matIndexInside);
            info.AddValue("ColorIndexOutside", this.matIndexOutside);
            info.AddValue("Edge1", edge1);
            info.AddValue("Edge2", edge2);
            info.AddValue("ProfileID", this.profileID);
            // parent reference has to be restored later
        }
        #endregion

        #region Public properties

        ///<summary>Get <see cref="FrameBase"/> this solid is attached to</summary>
        public FrameBase Parent
        {
            get { return this.parent; }
        }


        ///<summary>Get or set global depth offset of solid from construction drawing plane</summary>
        public double DepthOffset
        {
			get {return depthOffset;}
			set {depthOffset = value;}
        }

        ///<summary>Get or set <see cref="CySolid.Material"/> of solid</summary>
        public int MaterialIndex
        {
			get
			{
				return matIndexInside==matIndexOutside? matIndexOutside: -1;
			}
			set
			{
				matIndexInside = value;
				matIndexOutside = value;
			}
        }

        ///<summary>Get or set index of <see cref="CySolid.Material"/> of frame side to the interior</summary>
        public int MaterialIndexInside
        {
			get {return matIndexInside;}
			set {matIndexInside = value;}
        }

        ///<summary>Get or set index of <see cref="CySolid.Material"/> of frame side to the exterior</summary>
        public int MaterialIndexOutside
        {
			get {return matIndexOutside;}
			set {matIndexOutside = value;}
        }

        ///<summary>Get 2D edge of frame at one side</summary>
        public Line2 Edge1
        {
			get {return edge1;}
        }

        ///<summary>Get 2D edge of frame at another side</summary>
        public Line2 Edge2
        {
			get {return edge2;}
        }

        ///<summary>Get profile of solid</summary>
        ///<remarks>see <see cref="CyAEC.Elements.OpeningConstruction.Profile"/></remarks>
        public Profile Profile
        {
            get { return this.profile; }
        }

        ///<summary>Indicator weather bar node lines are computed</summary>
        public bool IsComputed
        {
            get
            {
				return !this.edge1.Equals(this.edge2);
            }
        }
        #endregion

        #region ICloneable Member
        ///<summary>Create a clone</summary>
        abstract public object Clone();
        #endregion

        ///<summary>Get a name for presentation to a user</summary>
        abstract public string GetTypeName();
        

        #region Solid interface
        ///<summary>Create solids of element</summary>
        ///<param name="solids">solids are added to this collection</param>
        virtual public void CreateSolids(SolidCollList solids)
		{
            if (solids == null)
            {
                throw new BaseArgumentNullException("solids");
            }
			
			Poly3 outline = this.CreateOutlinePoly3(); 
			Vector3 sweepPath = Vector3.unitY * profile.Depth;
			Solid pSolid = new Solid();
			
			pSolid.Sweep(outline,sweepPath, matIndexOutside, matIndexInside, matIndexOutside);
			
			// translate solid
			pSolid.Translate(0,this.Parent.DepthOffset+this.depthOffset,0);
			
			int nNewSolidID = solids.Add(pSolid);
		}
		
        ///<summary>Create a poly2 object representing the outline of this [<see cref="Edge1"/>, p2, p3, <see cref="Edge2"/>]</summary>
        ///<param name="overlap">additional overlap at start and end</param>
        ///<returns>A new <see cref="Poly2"/> object representing the outline of this element</returns>
        public Poly2 CreateOutlinePoly2(double overlap)
		{
			Vector2 v0 = edge1.p2-edge1.p1;
			double dv0 = v0.Normalize();
			Vector2 v1 = edge2.p2-edge2.p1;
			double dv1 = v1.Normalize();
			Line2 l1 = edge1;
			Line2 l2 = edge2;
			if (!CyMath.Util.NearZero(overlap))
			{
                l1 = new Line2(edge1);
                l1.Extend(overlap, overlap);
                l2 = new Line2(edge2);
                l2.Extend(overlap, overlap);
			}
			
			Poly2 pPoly = new Poly2();
			pPoly.Closed = true;
			pPoly.Points.Add(new Vector2(l1.p1.x,l1.p1.y));
			pPoly.Points.Add(new Vector2(l1.p2.x,l1.p2.y));
			
			// check parallel, omit miters
			if(v0.NearEqual(v1))
			{
				pPoly.Points.Add(new Vector2(l2.p2.x,l2.p2.y));
				pPoly.Points.Add(new Vector2(l2.p1.x,l2.p1.y));
			}
			else
			{
				// add p1 before p2 amd for comon string order
				pPoly.Points.Add(new Vector2(l2.p1.x,l2.p1.y));
				pPoly.Points.Add(new Vector2(l2.p2.x,l2.p2.y));
			}
			return pPoly;
		}

        ///<summary>Create a poly3 object representing the outline of this [<see cref="Edge1"/>, p2, p3, <see cref="Edge2"/>]</summary>
        ///<returns>A new <see cref="Poly3"/> object representing the outline of this element</returns>
        public Poly3 CreateOutlinePoly3()
		{
	    	Poly2 pPoly = this.CreateOutlinePoly2(0);
			pPoly.Winding = CyMath.Util.WindingRule.Clockwise;
	    	return pPoly.Raise(CyMath.Util.AxisType.YAxis,Plane.planeXZ);			
		}

        ///<summary>Set <see cref="Profile"/> of this element.
        /// If no corresponding profile is found, a new profile is created.
        ///</summary>
        ///<param name="width">width of profile in units of development</param>
        ///<param name="depth">depth of profile</param>
        ///<remarks> The optimization idea behind this is that a construction has only a few profile types and
        /// in reallity a lot of elements with same profile type.
        /// Reuse of already created profiles saves a lot of storage space and "setup" time at all.
        /// It also yields to a slightly better file compression.
        ///</remarks>
        public void SetProfile(double width, double depth)
		{
			if(parent == null || parent.Parent==null)
			{
				return;
			}
			profile = parent.Parent.SetProfile(width, depth, ref profileID);
		}

        ///<summary>Set <see cref="Profile"/> of this element.
        /// If no corresponding profile is found, a new profile is created.
        ///</summary>
        ///<param name="newProfile">a profile within this construction or one that should be copied to this construction</param>
        ///<remarks> The optimization idea behind this is that a construction has only a few profile types and
        /// in reallity a lot of elements with same profile type.
        /// Reuse of already created profiles saves a lot of storage space and "setup" time at all.
        /// It also yields to a slightly better file compression.
        ///</remarks>
        public void SetProfile(Profile newProfile)
        {
            if (parent == null)
            {
                return;
            }
            profile = parent.Parent.SetProfile(newProfile, ref profileID);
        }
		#endregion
        
        ///<summary>Restores references that are lost during deserialization</summary>
        ///<param name="parentFrame">parent frame this item is attached to</param>
        ///<remarks>Method is called after construction is fully loaded by serialization</remarks>
        public virtual void ReconstructReferences(FrameBase parentFrame)
		{
			this.parent = parentFrame;

            if (profileID < 0 || profileID >= this.parent.Parent.Profiles.Count)
            {
                this.profile = this.parent.Parent.Profiles[0] as Profile;
            }
            else
            {
                this.profile = this.parent.Parent.Profiles[profileID] as Profile;
            }

		}
        #region Private methods
        ///<summary>Copy values from this to destination object</summary>
        ///<param name="destination">the object this item is copied to</param>
        private void copyValuesTo(ElementBase destination)
        {
            destination.parent = this.parent;
            destination.depthOffset = this.depthOffset;
            destination.matIndexInside = this.matIndexInside;
            destination.matIndexOutside = this.matIndexOutside;
            destination.edge1.CopyValuesFrom(this.edge1);
            destination.edge2.CopyValuesFrom(this.edge2);
            destination.profile = this.profile;
            if (this.profile == null)
            {
                destination.profileID = this.profileID;
            } 
            else
            {
                destination.profileID = destination.parent.Parent.Profiles.IndexOfReference(destination.profile);
            }
        }
        #endregion
    }
    #endregion

    #region ElementFrameMullion
    ///<summary>Solid logic, Mullion</summary>
    [System.Serializable]
    public class ElementFrameMullion : ElementFrame
    {
        #region Public constructors

        ///<summary>Constructor</summary>
        ///<param name="parentFrame">not null parent frame, must be set during creation</param>
        public ElementFrameMullion(FrameBase parentFrame)
            : base(parentFrame)
        {
        }

        ///<summary>Constructor</summary>
        ///<param name="parentFrame">parent frame, must be set during creation</param>
        ///<param name="node1">first node of side</param>
        ///<param name="node2">last node of side</param>
        public ElementFrameMullion(FrameBase parentFrame, RasterNode node1, RasterNode node2)
            : base(parentFrame, node1, node2)
        {
        }

        ///<summary>Copy constructor</summary>
        ///<param name="source">not null source object</param>
        public ElementFrameMullion(ElementFrameMullion source)
            :base((ElementFrame)source)
        {
        }

        ///<summary>de-Serialization constructor</summary>
        protected ElementFrameMullion(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
        #endregion

        #region ICloneable Member
        ///<summary>Create a clone</summary>
        override public object Clone()
        {
            return new ElementFrameMullion(this);
        }
        #endregion

        #region Public methods
        ///<summary>Get a name for presentation to a user</summary>
        override public string GetTypeName()
        {
            return ResourceHelper.GetString("R_FRAMEMULLION");
        }
        #endregion
    }
    #endregion

    #region ElementFrameExtension
    ///<summary>Solid logic, Profile extension (loose)</summary>
    [System.Serializable]
    public class ElementFrameExtension : ElementBase
    {
        #region Private member

        ///<summary>position referencing id</summary>
        ///<remarks>
        /// id usually uses nodes left (<see cref="Line2.p1"/>) or right (<see cref="Line2.p2"/>)
        /// within on raster node
        ///</remarks>
        private int posID;
        private bool external;
        #endregion

        #region Public constructors

        ///<summary>Standard constructor</summary>
        ///<param name="parentFrame">parent frame this element is attached to, must be set during creation (init)</param> 
        ///<param name="defaultProfile">initial value of <see cref="Profile"/></param>
        public ElementFrameExtension(FrameBase parentFrame, Profile defaultProfile)
            : base(parentFrame, defaultProfile)
        {
            this.posID = -1;
            this.external = false;
        }

        ///<summary>Copy constructor</summary>
        ///<param name="source">assumed as valid</param>
        public ElementFrameExtension(ElementFrameExtension source)
            : base((ElementBase)source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            this.posID = source.posID;
            this.external = source.external;
        }

        ///<summary>de-Serialization constructor</summary>
		protected ElementFrameExtension(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
			:base(info,context)
        {
            this.posID = info.GetInt32("PosID");
            this.external = info.GetBoolean("External");
        }
        #endregion

        #region ICloneable Member

        ///<summary>Create a clone</summary>
        override public object Clone()
        {
            return new ElementFrameExtension(this);
        }
        #endregion

        #region ISerializable Member
        public override void CopyValuesFrom(ElementBase source)
        {
            base.CopyValuesFrom(source);

            if (source == this)
            {
                // this is already equal to source
                return;
            }

            ElementFrameExtension s = source as ElementFrameExtension;
            if (s == null)
            {
                throw new BaseArgumentException(Properties.Resources.IDS_ERROR_INVALID_TARGET, "source");
            }

            this.posID = s.posID;
            this.external = s.external;
        }

        ///<summary>Serialization method</summary>
        ///<param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> to populate with data</param>
        ///<param name="context">The destination (see <see cref="System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("PosID", this.posID);
            info.AddValue("External", this.external);
        }
        #endregion

        #region Public method

        ///<summary>Get a name for presentation to a user</summary>
        override public string GetTypeName()
        {
            return external ? ResourceHelper.GetString("R_FRAMEEXTENSIONEXTERNAL") : ResourceHelper.GetString("R_FRAMEEXTENSION");
        }
        #endregion

        #region Public properties
        ///<summary>Get or set position referencing id</summary>
        ///<remarks>
        /// id usually uses nodes left (<see cref="Line2.p1"/>) or right (<see cref="Line2.p2"/>)
        /// within on raster node
        ///</remarks>
        public int PosID
        {
            get { return this.posID; }
            set { this.posID = value; }
        }
        #endregion

        #region Public properties
        ///<summary>Get if frame is external, this causes different positioning on frame edge</summary>
        public bool External
        {
            get { return this.external; }
            set { this.external = value; }
        }
        #endregion
	}
    #endregion

    #region ElementFrameTransom
    ///<summary>Solid logic, Transom</summary>
    ///<remarks>Element is same as Mullion but transom-solid can not be switched to mullion-solid.
    /// Transoms compute positions if mullions are finished</remarks>
    [System.Serializable]
    public class ElementFrameTransom : ElementFrame
    {
        #region Public constructors

        ///<summary>Constructor</summary>
        ///<param name="parentFrame">not null parent frame, must be set during creation</param>
        public ElementFrameTransom(FrameBase parentFrame)
            : base(parentFrame)
        {
        }

        ///<summary>Constructor</summary>
        ///<param name="parentFrame">not null parent frame, must be set during creation</param>
        ///<param name="node1">first node of side</param>
        ///<param name="node2">last node of side</param>
        public ElementFrameTransom(FrameBase parentFrame, RasterNode node1, RasterNode node2)
            : base(parentFrame, node1, node2)
        {
        }

        ///<summary>Copy constructor</summary>
        ///<param name="source">assumed as valid</param>
        public ElementFrameTransom(ElementFrameTransom source)
            :base((ElementFrame)source)
        {
        }

        ///<summary>de-Serialization constructor</summary>
		protected ElementFrameTransom(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
			:base(info,context)
        {
        }
        #endregion

        #region ICloneable Member
        ///<summary>Create a clone</summary>
        override public object Clone()
        {
            return new ElementFrameTransom(this);
        }
        #endregion



        #region Public method
        ///<summary>Get a name for presentation to a user</summary>
        override public string GetTypeName()
        {
            return ResourceHelper.GetString("R_FRAMETRANSOM");
        }
        #endregion
    }
    #endregion

    #region CasementArchHalf
    ///<summary>A casement segment in form of an arch, half</summary>
    ///<remarks> use <see cref="Casement.ArchType"/> to get type <see cref="CyMath.Geo2D.ArchType.CHURCH"/> or 
    /// <see cref="CyMath.Geo2D.ArchType.Pointed"/>
    ///</remarks>
    [System.Serializable]
    public class CasementArchHalf : CasementArch
    {
        #region Public constructors

        ///<summary>Standard constructor</summary>
        ///<param name="parentConstruction">parent construction this element is attached to, 
        /// must be set during creation (init)</param> 
        ///<param name="archType">arch type</param>
        public CasementArchHalf(Construction parentConstruction, CyMath.Geo2D.ArchType archType)
            : base(parentConstruction, archType, new CyMath.Geo2D.ShapeArchHalf())
        {
        }

        ///<summary>Copy constructor</summary>
        ///<param name="source">assumed as valid</param>
        public CasementArchHalf(CasementArchHalf source)
            : base((CasementArch)source)
        {
        }

        ///<summary>De-Serialization constructor</summary>
		protected CasementArchHalf(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
			:base(info,context)
        {
        }
        #endregion

        #region ICloneable Member
        ///<summary>Create a clone</summary>
        override public object Clone()
        {
            return new CasementArchHalf(this);
        }
        #endregion

        #region ISerialization Member
        public override void CopyValuesFrom(Casement source)
        {
            base.CopyValuesFrom(source);

            if (source == this)
            {
                // this is already equal to source
                return;
            }

            if (!(source is CasementArchHalf))
            {
                throw new Brivelin.PrilaZo.BaseArgumentException(Brivelin.CyAEC.Properties.Resources.IDS_ERROR_INVALID_CASEMENT_TYPE, "source");
            }
        }
        #endregion

        #region Public properties
        ///<summary>Indicator if this element is mirrored</summary>
        public bool Mirrored
        {
            get
            {
                return this.ShapeArchHalf.Mirrored;
            }
            set
            {
                this.ShapeArchHalf.Mirrored = value;
            }
        }
        #endregion


        #region Private properties

        ///<summary>Get <see cref="CyMath.Geo2D.ShapeArchHalf"/> input shape definition object</summary>
        private CyMath.Geo2D.ShapeArchHalf ShapeArchHalf
        {
            get { return this.shape as CyMath.Geo2D.ShapeArchHalf; }
        }
        #endregion

        #region Public methods

        ///<summary>Get a name for presentation to a user</summary>
        override public string GetTypeName()
        {
            return ArchType == CyMath.Geo2D.ArchType.Pointed ? ResourceHelper.GetString("R_CASEMENT_ARCH_GOTHIC_HALF") : ResourceHelper.GetString("R_CASEMENT_ARCH_ROMANIC_HALF");
        }
        #endregion
    }
    #endregion
}
