namespace Brivelin.CyMath.Collections
{
    using System.Collections.Generic;

    /// <summary>
    /// A list of doubles held as DoubleObject items (the roof and divider code reads item.Value).
    /// </summary>
    public class DoubleCollection : List<DoubleObject>
    {
        public int Add(double value)
        {
            base.Add(new DoubleObject(value));
            return Count - 1;
        }
    }
}
