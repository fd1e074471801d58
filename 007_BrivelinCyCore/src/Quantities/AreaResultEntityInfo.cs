namespace Brivelin.CyCore.Quantities
{
    using System;
    using System.Runtime.Serialization;

    using Brivelin.PrilaZo;

    /// <summary>
    /// Data object that is bound to a entity object (<see cref="CyMath.Geo3D.Entity3"/>)
    /// to describe the calculation contribution to an AreaResult object.
    /// </summary>
    [Serializable]
    public class AreaResultEntityInfo :
        ICloneable, ISerializable
    {
        /// <summary>
        /// The formula string.
        /// </summary>
        private string formula;

        #region ctor/dtor

        /// <summary>
        /// Initializes a new instance of the <see cref="AreaResultEntityInfo"/> class.
        /// </summary>
        /// <param name="formula">Formula string.</param>
        public AreaResultEntityInfo(string formula)
        {
            // The formula is stored as given. Null is allowed and is serialized as-is under the
            // "Formula" key.
            this.formula = formula;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AreaResultEntityInfo"/> class.
        /// </summary>
        /// <param name="srcInfo">Source <see cref="AreaResultEntityInfo"/> object.</param>
        public AreaResultEntityInfo(AreaResultEntityInfo srcInfo)
        {
            // The copy constructor rejects null, so Clone always has a source.
            if (srcInfo == null)
            {
                throw new BaseArgumentNullException("srcInfo");
            }

            // Strings are immutable, so sharing the reference gives an independent copy.
            this.formula = srcInfo.formula;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AreaResultEntityInfo"/> class
        /// as part of a serialization stream.
        /// </summary>
        /// <param name="info">Serialization information.</param>
        /// <param name="context">Serialization context.</param>
        protected AreaResultEntityInfo(SerializationInfo info, StreamingContext context)
        {
            // get property values:
            this.formula = info.GetString("Formula");
        }

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Clones the object.
        /// </summary>
        /// <returns>A new <see cref="AreaResultEntityInfo"/> object.</returns>
        public virtual object Clone()
        {
            // Subclasses that add fields must override Clone, or clones lose the extra data.
            return new AreaResultEntityInfo(this);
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
            info.AddValue("Formula", this.formula);
        }

        #endregion

        #region Properties

        /// <summary>
        /// The formula string.
        /// </summary>
        public string Formula
        {
            get
            {
                // The text is fixed at construction or when CopyValuesFrom runs. There is no
                // public setter.
                return this.formula;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Copies the values of the <see cref="AreaResultEntityInfo"/> object
        /// to a <see cref="AreaResultEntityInfo"/>.
        /// </summary>
        /// <param name="destination">Destination object.</param>
        public virtual void CopyValuesTo(AreaResultEntityInfo destination)
        {
            // Copying goes through the destination's virtual CopyValuesFrom, so an overriding
            // subclass controls what it accepts.
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            // Copying onto itself is a no-op.
            if (destination == this)
            {
                return;
            }

            // Delegates so that the copy logic lives in one place, CopyValuesFrom.
            destination.CopyValuesFrom(this);
        }

        /// <summary>
        /// Copy the values from a <see cref="AreaResultEntityInfo"/>
        /// to a <see cref="AreaResultEntityInfo"/>.
        /// </summary>
        /// <param name="source">Source object.</param>
        public virtual void CopyValuesFrom(AreaResultEntityInfo source)
        {
            // Null throws. The same instance returns without change.
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }

            if (source == this)
            {
                return;
            }

            // Only the formula is copied. Subclass state has to be handled in overrides.
            this.formula = source.formula;
        }

        #endregion
    }
}
