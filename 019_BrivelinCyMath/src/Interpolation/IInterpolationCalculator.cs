namespace Brivelin.CyMath.Interpolation
{
    /// <summary>
    /// The arithmetic GenericInterpolator needs on its value type.
    /// </summary>
    public interface IInterpolationCalculator<T>
    {
        T Add(T a, T b);

        T Subtract(T a, T b);

        T Scale(T a, double b);

        /// <summary>
        /// The distance between two values.
        /// </summary>
        double IntervalSize(T a, T b);

        bool Equals(T a, T b);
    }
}
