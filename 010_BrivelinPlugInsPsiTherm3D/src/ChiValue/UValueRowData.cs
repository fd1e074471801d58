/*
 * Stores one U-value row: a name, a value, an area and a factor, whose product is the row's Sum.
 * The Round getters give display values rounded to 3 decimals, or to 2 for the factor, while their
 * setters store the unrounded number. Serialization writes only name, value, area and factor.
 * Copying also carries isFrozen, but number is never serialized or copied.
 */
using System;
using System.Runtime.Serialization;
using NineRays.Obfuscator;

namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
    [Serializable]
    public class UValueRowData:ISerializable,ICloneable 
    {
        #region Fields
        [NotObfuscate]
        private string name = "";
        [NotObfuscate]
        private int number = -1;
        [NotObfuscate]
        private double  value = 0;
        [NotObfuscate]
        private double area = 0;
        [NotObfuscate]
        private double factor = 1;
        [NotObfuscate]
        private bool isFrozen = false;
        #endregion Fields
        #region Constructors
        public UValueRowData () {}
        public UValueRowData (UValueRowData src) { CopyValuesFrom(src); }
        /// <summary>
        /// Sets the four given fields. Number is reset to -1 and isFrozen stays false.
        /// </summary>
        public UValueRowData (string n,double val,double a,double f)
        {
            name = n;
            value = val;
            area = a;
            factor = f;
            number = -1;
        }

        /// <summary>
        /// Reads the four fields that GetObjectData writes. If a read throws, the remaining fields
        /// keep their initializer values (factor 1, the others empty or 0). Number and isFrozen
        /// always start as -1 and false.
        /// </summary>
        protected UValueRowData(SerializationInfo info, StreamingContext context)
        {
            try {
                //Standard	
                name	= (string)info.GetValue("name",typeof(string));
                value	= (double)info.GetValue("value",typeof(double));
                area	= (double)info.GetValue("area",typeof(double));
                factor	= (double)info.GetValue("factor",typeof(double));
            } catch(Exception) {}
        }
        #endregion Constructors
	    #region Properties
        public string Name 
        {
            get { return name; }
            set { name = value; }
        }
        public int Number 
        {
            get { return number; }
            set { number = value; }
        }
        public double Value 
        {
            get { return value; }
            set { this.value = value; }
        }
        public double RoundValue 
        {
            get { return System.Math.Round(value,3); }
            set { this.value = value; }
        }
        public double Area 
        {
            get { return area; }
            set { area = value; }
        }
        public double RoundArea 
        {
            get { return System.Math.Round(area,3); }
            set { area = value; }
        }
        public double Factor 
        {
            get { return factor; }
            set { factor = value; }
        }
        public double RoundFactor 
        {
            get { return System.Math.Round(factor,2); }
            set { factor = value; }
        }
        public bool IsFrozen 
        {
            get { return isFrozen; }
            set { isFrozen = value; }
        }
        public double Sum { get { return value * area * factor; } }
        /// <summary>
        /// Rounds the product, not its rounded parts. Value 0.3333, area 3 and factor 1 give 1.0
        /// here, but RoundValue times RoundArea gives 0.999.
        /// </summary>
        public double RoundSum { get { return System.Math.Round(value * area * factor,3);} }
        #endregion Properties
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
            //Standard
			info.AddValue("name",name);
			info.AddValue("value",value);
			info.AddValue("area",area);
			info.AddValue("factor",factor);

		}
        public object Clone()
        {
            UValueRowData res = new UValueRowData ();
            res.CopyValuesFrom(this);
            return res;
        }
        /// <summary>
        /// Copies every field except number, so the target keeps its own number.
        /// </summary>
        public void  CopyValuesFrom(UValueRowData src)
        {
            name = src.name;
            value = src.value;
            area = src.area;
            factor = src.factor;
            isFrozen = src.isFrozen;
        }
    }
}
