/*
 * Holds one boundary row: a name, a number, and a value, length and factor whose product is the
 * row's Sum. The Round properties round only when read and store their input as given when set, so
 * columns bound to them leave the stored fields at full precision. GetObjectData writes name,
 * value, length and factor under fixed keys, and the serialization constructor reads them back.
 * Clone, the copy constructor and CopyValuesFrom copy those same four fields.
 */
using System;
using System.Runtime.Serialization;

using NineRays.Obfuscator;

namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
	[Serializable]
	public class PsiValueRowData : ISerializable, ICloneable
	{
        [NotObfuscateAttribute]
        private double value;    // Wert eines Boundaries
        [NotObfuscateAttribute]
		private double lenght;     // Länge des Boundaries 
        [NotObfuscateAttribute]
        private string name = ""; // Name des Boundaries
        /// <summary>
        /// Defaults to -1; only the Number setter changes it, since no constructor, copy or
        /// serialization path sets it.
        /// </summary>
        [NotObfuscateAttribute]
		private int number = -1;  // Tetgenboundary Number
        /// <summary>
        /// Defaults to 1.0 so that, unless set, the factor leaves the product value × length
        /// unchanged.
        /// </summary>
        [NotObfuscateAttribute]
        private double factor = 1.0; // Faktor Bezugsoberfläche

        #region c'tor's
        public PsiValueRowData()
        {
        }
        public PsiValueRowData(string n, double val, double l, double f)
        {
            name = n;
            value = val;
            lenght = l;
            factor = f;
        }
        public PsiValueRowData(PsiValueRowData src)
        {
            this.CopyValuesFrom(src);
        }

        /// <summary>
        /// The keys must match those GetObjectData writes; renaming one on only one side stops that
        /// field from being read back.
        /// </summary>
        protected PsiValueRowData(SerializationInfo info, StreamingContext context)
        {
            try
            {
                name = (string)info.GetValue("name", typeof(string));
                value = (double)info.GetValue("wert", typeof(double));
                lenght = (double)info.GetValue("l", typeof(double));
                factor = (double)info.GetValue("factor", typeof(double));
            }
            catch (System.Exception)
            {
            }
        } 
        #endregion

        #region Properties
        /// <summary>
        /// Bezeichnung
        /// </summary>
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        /// <summary>
        /// TetgenBoundaryNumber
        /// </summary>
        public int Number
        {
            get { return number; }
            set { number = value; }
        }
        /// <summary>
        /// Wert
        /// </summary>
        public double Value
        {
            get { return value; }
            set { this.value = value; }
        }
        /// <summary>
        /// Wert formatiert (3Dezimalen)
        /// </summary>
        public double RoundValue
        {
            // Rounds to three places using Math.Round's default to-even midpoint rule, so 0.12345
            // reads as 0.123.
            get { return Math.Round(this.value, 3); }
            set { this.value = value; }
        }
        /// <summary>
        /// Längen
        /// </summary>
        public double Lenght
        {
            get { return lenght; }
            set { lenght = value; }
        }
        /// <summary>
        /// Länge formatiert (3Dezimalen)
        /// </summary>
        public double RoundLenght
        {
            get { return Math.Round(lenght, 3); }
            set { lenght = value; }
        }
        /// <summary>
        /// Bezug auf Einflussfläche 
        /// Faktor
        /// </summary>
        public double Factor 
        { 
            get { return factor; }
            set { factor = value; }
        }
        /// <summary>
        /// Bezug auf Einflussfläche 
        /// Faktor formatiert (2Dezimalen)
        /// </summary>
        public double RoundFactor
        {
            // Rounds to two places, so a factor of 0.456 reads as 0.46.
            get { return Math.Round(factor, 2); }
            set { factor = value; }
        }
        /// <summary>
        /// Summe aus Boundary
        /// </summary>
        public double Sum
        {
            // Multiplies the stored, unrounded fields: 0.05 × 4 × 0.5 = 0.1. PsiValueList.Sum adds
            // these per row.
            get { return this.value * this.lenght * this.factor; }
        }
        /// <summary>
        /// Summe aus boundary formatiert (3Dezimalen)
        /// </summary>
        public double RoundSum
        {
            // Rounds only the product. Value 0.12345, length 2 and factor 1 give a Sum of 0.2469
            // and a RoundSum of 0.247, whereas RoundValue × length would give 0.246.
            get { return Math.Round(this.Sum,3); }
        }

        #endregion

        #region ISerializable Members
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Number is not written, so a deserialized row keeps its default of -1.
            info.AddValue("name", name);
            info.AddValue("wert", value);
            info.AddValue("l", lenght);
            info.AddValue("factor", factor);
        }
        #endregion

        #region ICloneable Members

        /// <summary>
        /// Builds a default row and copies into it, so the clone's Number is -1 whatever the
        /// source's Number holds.
        /// </summary>
        public object Clone()
        {
            PsiValueRowData rowDat = new PsiValueRowData();
            rowDat.CopyValuesFrom(this);
            return rowDat;
        }

        #endregion

        /// <summary>
        /// Reads the fields of src directly, so src must not be null. This row's number is left
        /// unchanged.
        /// </summary>
        public void CopyValuesFrom(PsiValueRowData src)
        {
            this.name = src.name;
            this.value = src.value;
            this.lenght = src.lenght;
            this.factor  = src.factor;
        }



	}
}
