namespace Brivelin.CyMath
{
    /// <summary>
    /// A double held by reference, so a method can hand a value back through its argument (and
    /// so a value can be kept as an object, for example in a Tag).
    /// </summary>
    public class DoubleObject
    {
        private double value;

        public DoubleObject()
        {
            this.value = 0.0;
        }

        public DoubleObject(double value)
        {
            this.value = value;
        }

        public double Value
        {
            get { return this.value; }
            set { this.value = value; }
        }
    }
}
