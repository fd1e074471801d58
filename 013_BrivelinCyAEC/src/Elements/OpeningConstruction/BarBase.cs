using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Serialization;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;


namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	///<summary>
    /// Bar logic, common base class
    ///</summary>
    [System.Serializable]
	public abstract class BarBase : System.Runtime.Serialization.ISerializable, System.ICloneable, ICopyable<BarBase>
    {
        ///<summary>Bar arrangement this bar is attached to</summary>
        protected BarArrangement parent;

        ///<summary>Bar flags</summary>
        protected BarFlags flags;

        ///<summary>Computed geometry</summary>
        protected Poly2 contour;

        #region Public constructors

        ///<summary>Constructor</summary>
        ///<param name="parentArrangement">unique parent arrangement</param>
        public BarBase(BarArrangement parentArrangement)
        {
            if (parentArrangement == null)
            {
                throw new BaseArgumentNullException(Brivelin.CyAEC.Properties.Resources.IDS_ERROR_INVALID_PARAM);
            }

            this.parent = parentArrangement;

            // init members
            this.flags = BarFlags.None;
        }

        ///<summary>Copy constructor</summary>
        ///<param name="srcInfo">source object</param>
        public BarBase(BarBase srcInfo)
        {
            // copy bar info
			if(srcInfo==null)
			{
				throw new BaseArgumentNullException(Brivelin.CyAEC.Properties.Resources.IDS_ERROR_INVALID_SOURCE);
			}

			srcInfo.copyValuesTo(this);
        }
        #endregion

        #region ISerializable Member
        ///<summary>de-Serialization constructor</summary>
        protected BarBase(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            this.flags = (BarFlags)info.GetValue("Flags", typeof(BarFlags));
        }

        ///<summary>Copy values from source to destination object</summary>
        ///<param name="destination">the object this item is copied to</param>
        public void CopyValuesTo(BarBase destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                // this is allready equal to destination
                return;
            }

            destination.CopyValuesFrom(this);
        }

        ///<summary>Copy values from source to destination object</summary>
        ///<param name="source">a source object</param>
        public virtual void CopyValuesFrom(BarBase source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            if (source == this)
            {
                // this is allready equal to source
                return;
            }

            source.copyValuesTo(this);
        }

        ///<summary>Serialization method</summary>
        ///<param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> to populate with data</param>
        ///<param name="context">The destination (see <see cref="System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
        public virtual void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            info.AddValue("Flags", this.flags);
            // parent reference has to be restored later
        }
        #endregion

        #region Public properties

        ///<summary>Get <see cref="BarArrangement"/> this bar is attached to</summary>
        public BarArrangement Parent
        {
            get { return this.parent; }
        }

        ///<summary>Fix x-position at computing if exterior position bas to be fixed</summary>
        public bool FixStartPosX
        {
            get { return FlagSet.AllFlagsSet(this.flags, BarFlags.FixStartPosX); }
            set
            {
                int nFlags = (int)this.flags;
                if (value)
                {
                    FlagSet.SetFlag(ref nFlags, (int)BarFlags.FixStartPosX);
                }
                else
                {
                    FlagSet.RemoveFlag(ref nFlags, (int)BarFlags.FixStartPosX);
                }
                this.flags = (BarFlags)nFlags;
            }
        }

        ///<summary>Fix y-position at computing if exterior position bas to be fixed</summary>
        public bool FixStartPosY
        {
            get { return FlagSet.AllFlagsSet(this.flags, BarFlags.FixStartPosY); }
            set
            {
                int nFlags = (int)this.flags;
                if (value)
                {
                    FlagSet.SetFlag(ref nFlags, (int)BarFlags.FixStartPosY);
                }
                else
                {
                    FlagSet.RemoveFlag(ref nFlags, (int)BarFlags.FixStartPosY);
                }
                this.flags = (BarFlags)nFlags;
            }
        }

        ///<summary>Fix x-position at computing if exterior position bas to be fixed</summary>
        public bool FixEndPosX
        {
            get { return FlagSet.AllFlagsSet(this.flags, BarFlags.FixEndPosX); }
            set
            {
                int nFlags = (int)this.flags;
                if (value)
                {
                    FlagSet.SetFlag(ref nFlags, (int)BarFlags.FixEndPosX);
                }
                else
                {
                    FlagSet.RemoveFlag(ref nFlags, (int)BarFlags.FixEndPosX);
                }
                this.flags = (BarFlags)nFlags;
            }
        }

        ///<summary>Fix y-position at computing if exterior position bas to be fixed</summary>
        public bool FixEndPosY
        {
            get { return FlagSet.AllFlagsSet(this.flags, BarFlags.FixEndPosY); }
            set
            {
                int nFlags = (int)this.flags;
                if (value)
                {
                    FlagSet.SetFlag(ref nFlags, (int)BarFlags.FixEndPosY);
                }
                else
                {
                    FlagSet.RemoveFlag(ref nFlags, (int)BarFlags.FixEndPosY);
                }
                this.flags = (BarFlags)nFlags;
            }
        }

        ///<summary>Get at which coordinate this element starts</summary>
        abstract public Vector2 StartPos { get; }

        ///<summary>Get at which coordinate this element ends</summary>
        abstract public Vector2 EndPos { get; }

        ///<summary>Indicator weather bar is computed</summary>
        public bool IsComputed
        {
            get
            {
                return this.contour != null;
            }
        }

        ///<summary>Get computed geometry</summary>
        public Poly2 Contour
        {
            get { return this.contour; }
        }
        #endregion
        #region ICloneable Member
        ///<summary>Create a clone</summary>
        abstract public object Clone();
        #endregion


        #region Public methods
        ///<summary>Translate object to another coordinate</summary>
        ///<param name="dx">delta offset in x-axis</param>
        ///<param name="dy">delta offset in y-axis</param>
        public virtual void Translate(double dx, double dy)
        {
            if (this.contour != null)
            {
                this.contour.Translate(dx, dy);
            }
        }
        #endregion

        #region Protected methods
        ///<summary>Compute bar geometry</summary>
        ///<param name="preCalcAreaBox">precalculated area box to improve processing performance</param>
        abstract protected internal void ComputeGeometry(BBox2 preCalcAreaBox);

        ///<summary>Restores references that are lost during deserialization</summary>
        ///<param name="parentArrangement">parent bar arrangement this item is attached to</param>
        ///<remarks>Method is called after construction is fully loaded by serialization</remarks>
        protected internal virtual void ReconstructReferences(BarArrangement parentArrangement)
        {
            this.parent = parentArrangement;
        }
        #endregion


        #region Private methods
        ///<summary>Copy values from source to destination object</summary>
        ///<param name="destination">the object this item is copied to</param>
        private void copyValuesTo(BarBase destination)
        {
            destination.parent = this.parent;
            destination.flags = this.flags;
            if (this.contour != null)
            {
                if (destination.contour != null)
                {
                    destination.contour.CopyValuesFrom(this.contour);
                }
                else
                {
                    destination.contour = new Poly2(this.contour);
                }
            }
            else
            {
                destination.contour = null;
            }
        }
        #endregion
    }
}
