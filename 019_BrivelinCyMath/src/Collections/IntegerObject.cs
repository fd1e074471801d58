using System;

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A boxed integer held by IntegerCollection, so an element can be changed in place.
    /// </summary>
    [Serializable]
    public class IntegerObject
    {
        private int value;

        public IntegerObject(int value)
        {
            this.value = value;
        }

        public int Value
        {
            get { return value; }
            set { this.value = value; }
        }

        public override string ToString()
        {
            return value.ToString();
        }
    }
}
