using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
    /// <summary>
    /// Material of an energy calculation layer.
    /// </summary>
    [Serializable()]
    public class EnevMaterial : IEnevMaterial, ICloneable, System.Runtime.Serialization.ISerializable
    {

        #region construction and cloning
        public EnevMaterial()
        {
        }
        /// <summary>
        /// copy constructor
        /// </summary>
        /// <param name="source"></param>
        public EnevMaterial(EnevMaterial source)
        {
            // The copy constructor leaves copying to CopyValuesTo, so a field added to the class
            // must also be added there or copies will silently drop it.
            source.CopyValuesTo(this);
        }
        /// <summary>
        /// deserilization constructor
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected EnevMaterial(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            // The keys read here must match the names written in GetObjectData one for one; a
            // missing key throws, because this constructor catches nothing.
            this.c = (double)info.GetValue("c", typeof(double));
            this.lambda = (double)info.GetValue("lambda", typeof(double));
            this.matName = (string)info.GetValue("matName", typeof(string));
            this.myMax = (double)info.GetValue("myMax", typeof(double));
            this.myMin = (double)info.GetValue("myMin", typeof(double));
            this.specificGravity = (double)info.GetValue("specificGravity", typeof(double));
            // Tag is written and read as a plain object, so whatever is stored in it must itself
            // be serializable or the whole material fails to serialize.
            this.tag = info.GetValue("tag", typeof(object));
            this.hatchNumber = (int)info.GetValue("hatchNumber", typeof(int));
        }


        /// <summary>
        /// serialization function.  
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            info.AddValue("c", this.c);
            info.AddValue("lambda", this.lambda);
            info.AddValue("matName", this.matName);
            info.AddValue("myMax", this.myMax);
            info.AddValue("myMin", this.myMin);
            info.AddValue("specificGravity", this.specificGravity);
            info.AddValue("tag", this.tag);
            info.AddValue("hatchNumber", this.hatchNumber);
        }
      
        /// <summary>
        /// implements ICloneable
        /// </summary>
        /// <returns></returns>
        public object Clone()
        {
            // Clone returns a new material with all fields copied, but Tag is copied by reference,
            // so the clone shares the same tag object.
            return new EnevMaterial(this);
        }
        /// <summary>
        /// copies one object's values to another.  useful in conjunction with sibling classes
        /// </summary>
        /// <param name="destination"></param>
        public void CopyValuesTo(EnevMaterial destination)
        {
            try
            {
                // An exception here is logged and swallowed, so a null destination gives no error
                // to the caller and leaves nothing copied.
                destination.c = this.c;
                destination.lambda = this.lambda;
                destination.matName = this.matName;
                destination.myMax = this.myMax;
                destination.myMin = this.myMin;
                destination.specificGravity = this.specificGravity;
                // Tag is assigned by reference and not cloned, so both materials point at the same
                // tag object afterwards.
                destination.tag = this.tag;
                destination.hatchNumber = this.hatchNumber;
            }

            catch (Exception exc)
            {
                CyUtil.Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Receives two materials and evaluates whether they are equal within a certain
        /// tolerance
        /// </summary>
        /// <returns>true if equal</returns>
        public static bool Compare(EnevMaterial m1, EnevMaterial m2, double tol)
        {
            if (String.Compare(m1.matName, m2.matName) != 0)
                return false;
            // The same absolute tol is used for every quantity regardless of unit, e.g. tol 0.01
            // allows 800 vs 800.01 kg/m³ and also 0.23 vs 0.24 W/mK.
            if (Math.Abs(m1.lambda - m2.lambda) > tol)
                return false;
            if (Math.Abs(m1.specificGravity - m2.specificGravity) > tol)
                return false;
            if (Math.Abs(m1.myMin - m2.myMin) > tol)
                return false;
            if (Math.Abs(m1.myMax - m2.myMax) > tol)
                return false;
            if (Math.Abs(m1.c - m2.c) > tol)
                return false;
            if (m1.hatchNumber != m2.hatchNumber)
                return false;
            
            return true;
        }

        /// <summary>
        /// copy all members from a IAECMaterial.  this is useful for conversions IAECMaterial->EnevMaterial or g2IAECFloorCovering->EnevMaterial
        /// </summary>
        /// <param name="mat"></param>
        public void CopyFromIAECMaterial(Brivelin.CyAEC.Materials.IAECMaterial mat)
        {
            try
            {
                // A null source leaves every value unchanged. HatchNumber and Tag are never taken
                // from the source.
                if (mat == null)
                    return;
                // The assignments run through the property setters in order, so a throwing getter
                // on mat leaves the earlier values already overwritten; the exception is only
                // logged.
                this.MatName = mat.Name;
                this.C = mat.SpecificThermalCapacity;
                this.Lambda = mat.ThermalConductivity;
                this.MyMax = mat.DiffusionResistanceMax;
                this.MyMin = mat.DiffusionResistanceMin;
                this.SpecificGravity = mat.WeightDensity;
            }

            catch (Exception exc)
            {
                CyUtil.Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }
        #endregion construction and cloning


        #region attributes
        private string matName = string.Empty;
        /// <summary>
        /// name of the material
        /// </summary>
        public string MatName
        {
            get { return matName; }
            set { matName = value; }
        }
        /// <summary>
        /// These initial values are the defaults of a fresh material and of any material made with
        /// the parameterless constructor.
        /// </summary>
        private double specificGravity = 800;
        /// <summary>
        /// specific gravity of the material (in kg/m?).  
        /// </summary>
        public double SpecificGravity
        {
            get { return specificGravity; }
            set { specificGravity = value; }
        }

        private double lambda = 0.23;
        /// <summary>
        /// the thermal transmittence of the material W/mK) in DIN4108, where it is indeicated by the greek char "lambda"
        /// </summary>
        public double Lambda
        {
            get { return lambda; }
            set { lambda = value; }
        }

        private int hatchNumber = 0;
        /// <summary>
        /// hatchNumber indicating the kind of hatch to use in constructing viusalizations
        /// </summary>
        public int HatchNumber
        {
            get { return hatchNumber; }
            set { hatchNumber = value; }
        }

        private double c = 1.0;
        /// <summary>
        /// Spezifische Wärmekapazität in Wh/kgK
        /// </summary>
        public double C
        {
            get { return c; }
            set { c = value; }
        }
        private double myMin = 5.0;
        /// <summary>
        /// secific diffusionresistance in Vapor (min)
        /// </summary>
        public double MyMin
        {
            get { return myMin; }
            set { myMin = value; }
        }
        private double myMax = 10.0;
        /// <summary>
        /// secific diffusionresistance in Vapor (max)
        /// </summary>
        public double MyMax
        {
            get { return myMax; }
            set { myMax = value; }
        }
        private object tag = null;
        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }
        #endregion attributes



    }
}
