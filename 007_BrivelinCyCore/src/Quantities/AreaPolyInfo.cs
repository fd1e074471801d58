namespace Brivelin.CyCore.Quantities
{
    using System;
    using System.Runtime.Serialization;

    using Brivelin.CyMath.Geo3D;
    using Brivelin.PrilaZo;

    /// <summary>
    /// Data object that is bound to a polygon object (<see cref="Poly3"/> or
    /// <see cref="Poly3Ex"/>) to describe the calculation contribution to an AreaResult object.
    /// </summary>
    [Serializable]
    public abstract class AreaPolyInfo :
        ICloneable, ISerializable
    {
        /// <summary>
        /// The contribution factor.
        /// </summary>
        private double contributionFactor;
        
        #region ICloneable Members

        /// <summary>
        /// Clones the object.
        /// </summary>
        /// <returns>A new <see cref="AreaPolyInfo"/> object.</returns>
        public abstract object Clone();

        #endregion

        #region ctor/dtor

        /// <summary>
        /// Initializes a new instance of the <see cref="AreaPolyInfo"/> class.
        /// </summary>
        /// <param name="polyFactor">Contribution factor.</param>
        public AreaPolyInfo(double polyFactor)
        {
            // The factor scales this polygon's area in AreaResult. A value of 1.0 adds no bracket
            // to the formula, and a value near zero drops the polygon from the formula but not
            // from CalculateArea.
            this.contributionFactor = polyFactor;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AreaPolyInfo"/> class.
        /// </summary>
        /// <param name="srcInfo">Source <see cref="AreaPolyInfo"/> object.</param>
        public AreaPolyInfo(AreaPolyInfo srcInfo)
        {
            // Derived copy constructors depend on this guard.
            if (srcInfo == null)
            {
                throw new BaseArgumentNullException("srcInfo");
            }

            // Only the factor lives in this base class. Derived classes copy their own fields.
            this.contributionFactor = srcInfo.contributionFactor;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AreaPolyInfo"/> class
        /// as part of a serialization stream.
        /// </summary>
        /// <param name="info">Serialization information.</param>
        /// <param name="context">Serialization context.</param>
        protected AreaPolyInfo(SerializationInfo info, StreamingContext context)
        {
            // get property values:
            this.contributionFactor = info.GetDouble("ContributionFactor");
        }

        #endregion

        #region ISerializable Members

        /// <summary>
        /// Get the object data for serialization.
        /// </summary>
        /// <param name="info">Serialization information.</param>
        /// <param name="context">Serialization context.</param>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Add serialization data:
            info.AddValue("ContributionFactor", this.contributionFactor);
        }

        #endregion

        #region Properties

        /// <summary>
        /// The contribution factor.
        /// </summary>
        public double ContributionFactor
        {
            // Read-only. It changes only through CopyValuesFrom.
            get
            {
                return this.contributionFactor;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Copies the values of the <see cref="AreaPolyInfo"/> object
        /// to a <see cref="AreaPolyInfo"/>.
        /// </summary>
        /// <param name="destination">Destination object.</param>
        public virtual void CopyValuesTo(AreaPolyInfo destination)
        {
            // Null destination throws. Self-copy is skipped.
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                return;
            }

            // Calls the destination's virtual CopyValuesFrom, so derived classes can extend the
            // copy.
            destination.CopyValuesFrom(this);
        }

        /// <summary>
        /// Copy the values from a <see cref="AreaPolyInfo"/>
        /// to a <see cref="AreaPolyInfo"/>.
        /// </summary>
        /// <param name="source">Source object.</param>
        public virtual void CopyValuesFrom(AreaPolyInfo source)
        {
            // Same guard order as CopyValuesTo: null first, then identity.
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            if (source == this)
            {
                return;
            }

            // Overrides should call the base so that the factor is also copied.
            this.contributionFactor = source.contributionFactor;
        }

        #endregion
    }
}
