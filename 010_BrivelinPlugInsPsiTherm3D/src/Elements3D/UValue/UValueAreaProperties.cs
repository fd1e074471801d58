/*
 * Holds the U-value catalogue used to color and label U-value areas. UValueItem carries a name, a
 * value and a color, serialized under fixed keys. UValueTable is a list of items that clones
 * deeply and looks items up by index without throwing. It also finds the first item equal to a
 * given one under UValueItem.Compare.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using NineRays.Obfuscator;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Resources;
using Brivelin.CyMath;
using Brivelin.PrilaZo;



namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue
{
    [Serializable]
    public class UValueItem : System.Runtime.Serialization.ISerializable, ICloneable
    {
        [NotObfuscate()]
        string name = "";
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        [NotObfuscate()]
        double value = 0;
        public double Value
        {
            get { return value; }
            set { this.value = value; }
        }
        [NotObfuscate()]
        Color theColor = Color.Empty;
        public Color TheColor
        {
            get { return theColor; }
            set {  theColor = value; }
        }

        #region .
        //constructor 
        public UValueItem()
        {

        }
        /// <summary>
        /// Copies all three fields from src; a null src throws.
        /// </summary>
        public UValueItem(UValueItem src)
        {
            CopyValuesFrom(src);
        }

        /// <summary>
        /// Deserialization constructor.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>

        protected UValueItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            // A missing or mistyped key stops reading at that point; earlier fields keep the
            // values read, later ones their defaults.
            try
            {
                name = (string)info.GetValue("StrName", typeof(string));
                value = (double)info.GetValue("Value", typeof(double));
                theColor = (Color)info.GetValue("Color", typeof(Color));
            }
            catch (System.Exception) { }
        }
        /// <summary>
        /// GetObjectData method for serialization
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>

        public virtual void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            info.AddValue("StrName", name);
            info.AddValue("Value", value);
            info.AddValue("Color", theColor);
        }
        #endregion


        public object Clone()
        {
            UValueItem item = new UValueItem();
            item.CopyValuesFrom(this);

            return item;
        }
        public void CopyValuesFrom(UValueItem src)
        {
            name = src.name;
            value = src.value;
            theColor = src.theColor;
        }

        /// <summary>
        /// Items match when values differ by at most 1E-6, colors have the same ARGB value and
        /// names are equal ignoring case. For example, 0.2800001 named Wall matches 0.28 named
        /// wall.
        /// </summary>
        public bool Compare(UValueItem test)
        {
            if (Math.Abs(value - test.value) > 1E-6)
            {
                return false;
            }

            if (theColor.ToArgb() != test.theColor.ToArgb())
            {
                return false;
            }

            if (String.Compare(name, test.name, true) != 0)
            {
                return false;
            }
            return true;
        }
    }
    [Serializable]
    public class UValueTable : List<UValueItem>, ICloneable
    {
        #region .
        //constructor 
        [NotObfuscate()]
        public UValueTable()
        {

        }

        /// <summary>
        /// Deserialization constructor.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected UValueTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) { }

        /// <summary>
        /// GetObjectData method for serialization
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public virtual void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {

        }

        #endregion


        /// <summary>
        /// Deep copy: each item is cloned, so changing the copy does not touch this table's items.
        /// </summary>
        public object Clone()
        {
            UValueTable item = new UValueTable();

            foreach (UValueItem src in this)
            {
                item.Add(src.Clone() as UValueItem);             
            }
            return item;
        }


        /// <summary>
        /// Returns null instead of throwing for an out-of-range index, including -1. U-value areas
        /// then fall back to white and an unassigned tooltip.
        /// </summary>
        public UValueItem GetItem(int i)
        {
            try
            {
                if (i < 0)
                {
                    return null;
                }

                if (i >= this.Count)
                {
                    return null;
                }
                return this[i];
            }
            catch
            {
                return null;
            }
        }
        /// <summary>
        /// Returns the index of the first item matching uItem under Compare, or -1 when none does.
        /// </summary>
        public int FindRedundantItem(UValueItem uItem)
        {
            foreach (UValueItem item in this)
            {
                if (uItem.Compare(item)) 
                {
                    return IndexOf(item);
                }               
            }
            return -1;
        }
        /// <summary>
        /// Replaces the contents with clones of src's items, so the two tables share no item
        /// instances.
        /// </summary>
        public void CopyValuesFrom(UValueTable src)
        {
            Clear();
            foreach (UValueItem item in src)
            {
                Add(item.Clone() as UValueItem);
            }
        }

    }
}
