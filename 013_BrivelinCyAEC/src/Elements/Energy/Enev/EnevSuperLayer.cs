/*
 * Holds one layer of an energy calculation: an EnevMaterial, a thickness and an arbitrary tag.
 * Copying, cloning and serialization all move these same three values. The copy path runs the base
 * copy first, then copies the material's values into the destination's own material instance, so
 * the material object itself is not shared, while the tag is shared by reference. Compare checks
 * thickness and material within a tolerance and checks the tag by Equals.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
    /// <summary>
    /// EnevSuperLayer.cs
    /// </summary>
    [Serializable()]
    public class EnevSuperLayer : EnevBaseObject, ICopyable<EnevSuperLayer>, IEnevSuperLayer, ICloneable, System.Runtime.Serialization.ISerializable
    {
        #region Construction and Clone 
        public EnevSuperLayer()
        {
        }
        /// <summary>
        /// copy constructor
        /// </summary>
        /// <param name="source"></param>
        public EnevSuperLayer(EnevSuperLayer source)
             : base(source)
        {
            // Runs after the base copy constructor, while this object's fields still hold their
            // initializer values, so this.material is a fresh EnevMaterial that receives the
            // source material's values.
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// deserilization constructor
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected EnevSuperLayer(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            try
            {
                // If any read here throws, this and the following fields keep their initializer
                // defaults (a new EnevMaterial, thickness 0.49, null tag) and the error is only
                // logged.
                this.material = (EnevMaterial)info.GetValue("material", typeof(EnevMaterial));
                this.tag = info.GetValue("tag", typeof(object));
                thickness = (double)info.GetValue("thickness", typeof(double));
            }
            catch (Exception exc)
            {
                CyUtil.Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// serialization function.  
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            // Keys must match the names read back by the deserialization constructor.
            info.AddValue("material", this.material);
            info.AddValue("tag", this.tag);
            info.AddValue("thickness", this.thickness);
        }
        /// <summary>
        /// Implements ICloneable
        /// </summary>
        /// <returns></returns>
        public override object Clone()
        {
            return new EnevSuperLayer(this);
        }
        /// <summary>
        /// copies values from another to this
        /// </summary>
        /// <param name="source"></param>
        public void CopyValuesFrom(EnevSuperLayer source)
        {
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// copies values from this to an destination
        /// </summary>
        /// <param name="des"></param>
        public void CopyValuesTo(EnevSuperLayer des)
        {
            base.CopyValuesTo(des);
            // Needs both this.material and des.material to be non-null; a null one throws a
            // NullReferenceException, which this method does not catch.
            material.CopyValuesTo(des.material);
            // The tag is assigned by reference, so the source and the copy share the same tag
            // object.
            des.tag = tag;
            des.thickness = thickness;
        }

        #endregion Construction and Clone

        #region attributes
        
        private EnevMaterial material = new EnevMaterial();
        /// <summary>
        /// material
        /// </summary>
        public EnevMaterial Material
        {
            get { return material; }
            // Assigning here replaces the instance itself, whereas CopyValuesTo writes into the
            // destination's existing instance.
            set { material = value; }
        }
        private double thickness = 0.49;
        /// <summary>
        /// thickness of the EnevSuperLayer
        /// </summary>
        public double Thickness
        {
            get { return thickness; }
            set { thickness = value; }
        }
        private object tag = null;
        /// <summary>
        /// user data; compared with Equals
        /// </summary>
        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }
        #endregion attributes

        /// <summary>
        /// Compares to EnevSuperlayer for equality
        /// </summary>
        /// <param name="esl1"></param>
        /// <param name="esl2"></param>
        /// <param name="dTol"></param>
        public static bool Compare(EnevSuperLayer esl1, EnevSuperLayer esl2, double dTol)
        {
            try
            {
                // Example: thicknesses 0.49 and 0.4905 with dTol 0.001 differ by 0.0005, which
                // does not exceed the tolerance, so checking continues.
                if (Math.Abs(esl1.thickness - esl2.thickness) > dTol)
                    return false;
                // A null tag only matches another null tag; two non-null tags are compared by
                // Equals just below.
                if ((esl1.tag != null && esl2.tag == null) ||
                   (esl1.tag == null && esl2.tag != null))
                    return false;
                if (esl1.tag != null && esl2.tag != null)
                {
                    if (!esl1.tag.Equals(esl2.tag))
                        return false;
                }
                return EnevMaterial.Compare(esl1.Material, esl2.Material, dTol);
            }
            catch (Exception exc)
            {
                // Any exception, such as from a null argument or a null material, is logged and
                // counts as not equal.
                CyUtil.Logging.Log(null, exc.StackTrace, LoggingType.Error);
                return false;
            }
        }  
    }
}
