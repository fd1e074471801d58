using System;

namespace Brivelin.CyMath
{
    /// <summary>
    /// Plain numeric constants: pi, its half and quarter, the measuring tolerance, degrees to radians, millimetres to metres.
    /// </summary>
    public static class Constants
    {
        public const double kPi = Math.PI;
        public const double kPi_Half = Math.PI / 2;
        public const double kPi_Quarter = Math.PI / 4;
        /// <summary>The tolerance of point-on-line tests (Util's default).</summary>
        public const double kMeasureTolerance = Util.EpsDefault;
        public const double PI = Math.PI;
        public const double PI_HALF = Math.PI / 2;
        public const double DEG2RAD = Math.PI / 180;
        public const double MM2M = 0.001;
    }
}
