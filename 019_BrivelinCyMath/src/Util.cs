using System;
using Brivelin.CyMath.Interpolation;

namespace Brivelin.CyMath {
	/// <summary>
	/// This class provides some utility constants, as well as some utility functions.
	/// Is not instantiable.
	/// </summary>
	public sealed class Util {
		/// <summary>
		/// The AxisType enumeration specifies the planes of the 3D coordinate space. You can use this when using a coordinate system.
		/// </summary>
		public enum AxisType {
			XAxis,
			YAxis,
			ZAxis,
			X = XAxis,
			Y = YAxis,
			Z = ZAxis,
			XY = ZAxis + 1,
			Vector,
			// names of other versions the 013 files use: same-meaning values, the rest added at the end.
			AxisXZ
		};

		/// <summary>
		/// The PlaneSide enumeration specifies the three ways that planes can intersect.
		/// </summary>
		public enum PlaneSide {
			Coplanar,
			Positive,
			Negative
		}

		/// <summary>
		/// The PlaneType enumeration specifies the plane of the 2D coordinate space in which an object resides.
		/// </summary>
		public enum PlaneType {
			PlaneXY,
			PlaneXZ,
			PlaneYZ,
			PlaneSelf
		}

		/// <summary>
		/// The Sign enumeration specifies whether a value is positive, negative, or zero.
		/// </summary>
		public enum Sign {
			Negative = -1,
			Zero = 0,
			Positive = 1
		}

		/// <summary>
		/// The VectorSide enumeration specifies the ways that a 2D points can be positioned relative to another's vector.
		/// </summary>
		public enum VectorSide {
			RightSide = -1,
			Collinear = 0,
			LeftSide = 1,
			// names of another version 024 uses
			On = Collinear
		}

		/// <summary>
		/// The WindingRule enumeration specifies the direction of the turn that must be made to point the [counter]clockwise comparison vector at the point being compared.
		/// </summary>
		public enum WindingRule {
			Clockwise = -1,
			None = 0,
			CounterClockwise = 1,
			Positive = CounterClockwise,
			WindingOdd = 2,
			// names of other versions the 013 files use: same-meaning values, the rest added at the end.
			NegPositive,
			/// <summary>Not a winding of any polygon: setting it reverses the points.</summary>
			UsingWindingRule,
			Undefined = None,
			CW = Clockwise,
			ClockWise = Clockwise,
			CCW = CounterClockwise,
			CountClockWise = CounterClockwise,
			POSITIVE = Positive
		}

		/// <summary>
		/// Prevent initialization
		/// </summary>
		private Util() {
		}

		/// <summary>
		/// Angle constants: 2 pi, pi / 2 and 3 pi / 2.
		/// </summary>
		public const double TWOPI = Math.PI * 2.0;
		public const double HALFPI = Math.PI / 2.0;
		public const double T3HALFPI = Math.PI * 1.5;

		/// <summary>
		/// Angle conversion from degree to RAD
		/// </summary>
		public static double RadiansPerDegree = Math.PI / 180.0;

		/// <summary>
		/// Angle conversion from RAD to degree
		/// </summary>
		public static double DegreesPerRadian = 180.0 / Math.PI;

		/// <summary>
		/// Converts degrees to radians
		/// </summary>
		/// <param name="degrees"></param>
		/// <returns></returns>
		public static double DegreesToRadians(double degrees) {
			return degrees * RadiansPerDegree;
		}

		/// <summary>
		/// Converts radians to degrees
		/// </summary>
		/// <param name="radians"></param>
		/// <returns></returns>
		public static double RadiansToDegrees(double radians) {
			return radians * DegreesPerRadian;
		}

		#region Trigonometric functions
		/// <summary>
		/// Sine using radian angle
		/// </summary>
		/// <param name="angle">Angle in radian</param>
		/// <returns></returns>
		public static double Sin(double angle) {
			return Math.Sin(angle);
		}

		/// <summary>
		/// Cosine using radian angle
		/// </summary>
		/// <param name="angle">Angle in radian</param>
		/// <returns></returns>
		public static double Cos(double angle) {
			return Math.Cos(angle);
		}

		/// <summary>
		/// Tangent using radian angle
		/// </summary>
		/// <param name="angle">Angle in radian</param>
		/// <returns></returns>
		public static double Tan(double angle) {
			return Math.Tan(angle);
		}

		/// <summary>
		/// Inverse arc sine (also called arc sine) using radian angle
		/// </summary>
		/// <param name="angle">Angle in radian</param>
		/// <returns></returns>
		public static double ASin(double angle) {
			return Math.Asin(angle);
		}

		/// <summary>
		/// Inverse arc cos (also called arc cos) using radian angle
		/// </summary>
		/// <param name="angle">Angle in radian</param>
		/// <returns></returns>
		public static double ACos(double angle) {
			return Math.Acos(angle);
		}

		/// <summary>
		/// Inverse arc tangent (also called arc tangent) using gradient value
		/// </summary>
		/// <param name="tangens">Tangent angle</param>
		/// <returns></returns>
		public static double Atan(double tangens) {
			return Math.Atan(tangens);
		}

		/// <summary>
		/// Inverse arc tangent (also called arc tangent) using gradient value
		/// </summary>
		/// <param name="x">X factor or upright leg length of the triangle like this \|</param>
		/// <param name="y">Y factor or bottom leg length of the triangle like this \|</param>
		/// <returns></returns>
		public static double Atan2(double y, double x) {
			return Math.Atan2(y, x);
		}

		#endregion
		#region Min, Max
		/// <summary>
		/// Compares both values and returns the higher one
		/// </summary>
		/// <param name="value1"></param>
		/// <param name="value2"></param>
		/// <returns></returns>
		public static double Max(double value1, double value2) {
			return Math.Max(value1, value2);
		}

		/// <summary>
		/// Compares both values and returns the higher one
		/// </summary>
		/// <param name="value1"></param>
		/// <param name="value2"></param>
		/// <returns></returns>
		public static float Max(float value1, float value2) {
			return Math.Max(value1, value2);
		}

		/// <summary>
		/// Compares both values and returns the higher one
		/// </summary>
		/// <param name="value1"></param>
		/// <param name="value2"></param>
		/// <returns></returns>
		public static int Max(int value1, int value2) {
			return Math.Max(value1, value2);
		}

		/// <summary>
		/// Compares both values and returns the lower one
		/// </summary>
		/// <param name="value1"></param>
		/// <param name="value2"></param>
		/// <returns></returns>
		public static double Min(double value1, double value2) {
			return Math.Min(value1, value2);
		}

		/// <summary>
		/// Compares both values and returns the lower one
		/// </summary>
		/// <param name="value1"></param>
		/// <param name="value2"></param>
		/// <returns></returns>
		public static float Min(float value1, float value2) {
			return Math.Min(value1, value2);
		}

		/// <summary>
		/// Compares both values and returns the lower one
		/// </summary>
		/// <param name="value1"></param>
		/// <param name="value2"></param>
		/// <returns></returns>
		public static int Min(int value1, int value2) {
			return Math.Min(value1, value2);
		}
		#endregion
		#region NearEqual

		/// <summary>
		/// The default epsilon/tolerance for float values
		/// </summary>
		public const float EpsDefaultF = 0.00001f;

		/// <summary>
		/// Checks if both values are near at each other within some tolerance.
		/// </summary>
		/// <param name="a"></param>
		/// <param name="b"></param>
		/// <returns></returns>
		public static bool NearEqual(float a, float b) {
			return NearEqual(a, b, EpsDefaultF);
		}

		/// <summary>
		/// Checks if both values are near at each other within some tolerance.
		/// </summary>
		/// <param name="a"></param>
		/// <param name="b"></param>
		/// <param name="tolerance"></param>
		/// <returns></returns>
		public static bool NearEqual(float a, float b, float tolerance) {
			// The comparison is inclusive. A NaN on either side gives false.
			return Abs(b - a) <= tolerance;
		}

		/// <summary>
		/// The default epsilon/tolerance for double values
		/// </summary>
		public const double EpsDefault = 0.00000001;

		/// <summary>
		/// The default epsilon/tolerance for double values (1e-14)
		/// </summary>
		public const double EpsPow2 = 0.00000000000001;

		/// <summary>
		/// Checks if both values are near at each other within some tolerance.
		/// </summary>
		/// <param name="a"></param>
		/// <param name="b"></param>
		/// <returns></returns>
		public static bool NearEqual(double a, double b) {
			return NearEqual(a, b, EpsDefault);
		}

		/// <summary>
		/// Checks if both values are near at each other within some tolerance.
		/// </summary>
		/// <param name="a"></param>
		/// <param name="b"></param>
		/// <param name="tolerance"></param>
		/// <returns></returns>
		public static bool NearEqual(double a, double b, double tolerance) {
			return Abs(b - a) <= tolerance;
		}

		/// <summary>
		/// Checks whether a near zero (the default tolerance is 0.00000001)
		/// </summary>
		/// <param name="a"></param>
		/// <returns></returns>
		public static bool NearZero(double a) {
			return NearZero(a, EpsDefault);
		}

		/// <summary>
		/// Checks whether a near zero by some tolerance
		/// </summary>
		/// <param name="a"></param>
		/// <param name="tolerance"></param>
		/// <returns></returns>
		public static bool NearZero(double a, double tolerance) {
			return Abs(a) <= tolerance;
		}
		#endregion Approx

		/// <summary>
		/// Calculates the inverted square root of the number.
		/// </summary>
		/// <param name="number"></param>
		/// <returns></returns>
		public static double InvSqrt(double number) {
			return 1.0 / Sqrt(number);
		}

		#region Math
		/// <summary>
		/// Provides optimized square root calculation
		/// </summary>
		/// <param name="number"></param>
		/// <returns></returns>
		public static float Sqrt(float number) {
			// Rounds to 1e-05 through Round(float) before taking the root, so nearby inputs give
			// the same result.
			return (float)Sqrt(Round(number));
		}

		/// <summary>
		/// Provides optimized square root calculation
		/// </summary>
		/// <param name="number"></param>
		/// <returns></returns>
		public static double Sqrt(double number) {
			return Math.Sqrt(number);
		}

		/// <summary>
		/// Calculates the power of a base value to an exponent
		/// </summary>
		/// <param name="x">Base value</param>
		/// <param name="y">Exponent</param>
		/// <returns></returns>
		public static double Pow(double x, double y) {
			return Math.Pow(x, y);
		}

		/// <summary>
		/// Returns the absolute value
		/// </summary>
		/// <param name="val"></param>
		/// <returns></returns>
		public static int Abs(int val) {
			return Math.Abs(val);
		}

		/// <summary>
		/// Return the absolute value
		/// </summary>
		/// <param name="val"></param>
		/// <returns></returns>
		public static float Abs(float val) {
			return Math.Abs(val);
		}

		/// <summary>
		/// Return the absolute value
		/// </summary>
		/// <param name="val"></param>
		/// <returns></returns>
		public static double Abs(double val) {
			return Math.Abs(val);
		}
		#endregion

		#region Wrapping
		/// <summary>
		/// Brings the angle in a normalized range
		/// </summary>
		/// <param name="angle"></param>
		/// <returns></returns>
		public static double NormalizeAngle(double angle) {
			//Cut-off
			while( angle > 2 * PI ) {
				// Brings the angle into [0, 2π). Values within EpsDefault of 0 or of 2π become 0.
				// For example, -π/2 gives 3π/2. Very large magnitudes take many loop passes.
				angle -= 2 * PI;
			}
			//Nearzero
			if( NearZero(angle) ) {
				angle = 0;
			}
			//Face positive-domain
			while( angle < 0 ) {
				angle += 2 * PI;
			}
			//Nearequal
			if( NearEqual(angle, 2 * PI) ) {
				angle = 0;
			}
			return angle;
		}

		/// <summary>
		/// Normalize a wrapped index
		/// </summary>
		/// <param name="index"></param>
		/// <param name="count"></param>
		/// <returns></returns>
		public static int NormalizeIndex(int index, int count) {
			if( index < 0 ) {
				// Wraps by a single count only. With count 5, -1 gives 4 and 5 gives 0. Inputs
				// outside [-count, 2*count) stay out of range.
				return index + count;
			}
			if( index >= count ) {
				return index - count;
			}
			return index;
		}
		#endregion

		#region Rounding
		/// <summary>
		/// Rounds a value at 1e-06.
		/// </summary>
		/// <param name="number"></param>
		/// <returns></returns>
		public static double Round(double number) {
			return Round(number, 6);
		}

		/// <summary>
		/// Rounds a value at the given number of digits.
		/// </summary>
		/// <param name="number"></param>
		/// <param name="digits"></param>
		/// <returns></returns>
		public static double Round(double number, int digits) {
			// AwayFromZero makes 2.5 round to 3 and -2.5 to -3, not to the even neighbour.
			return Math.Round(number, digits, MidpointRounding.AwayFromZero);
		}

		/// <summary>
		/// Rounds a value at 1e-05 since floats are having more noise in the decimals.
		/// </summary>
		/// <param name="number"></param>
		/// <returns></returns>
		public static double Round(float number) {
			// Rounds to five decimals with halves going up. For example, 0.123456f gives about
			// 0.12346.
			return Math.Floor(number / 1e-5 + .5) * 1e-5;
		}

		/// <summary>
		/// Rounds a value at zero since integers can not have decimals.
		/// </summary>
		/// <param name="number"></param>
		/// <returns></returns>
		public static double Round(int number) {
			return Round(number, 0);
		}

		/// <summary>
		/// Rounds a double value to its integer
		/// </summary>
		/// <param name="number"></param>
		/// <returns></returns>
		public static int RoundToInt(double number) {
			double sign = (number < 0) ? -0.5 : 0.5;
			// The cast truncates toward zero, so adding ±0.5 first rounds halves away from zero:
			// 2.5 gives 3 and -2.5 gives -3.
			return (int)(number + sign);
		}

		/// <summary>
		/// Checks if the digit is decimal and if it is at its significance.
		/// </summary>
		/// <param name="number"></param>
		/// <param name="digit"></param>
		/// <returns></returns>
		public static bool IsSignificantDigit(double number, int digit) {
			if( digit < 1 ) {
				return false;
			}
			double rnumber = Round(number, digit - 1);
			double fraction = number % rnumber;
			double diff = Pow(0.1, digit);
			if( number < 0 ) {
				return NearEqual(fraction, -diff) || fraction < -diff;
			}
			return NearEqual(fraction, diff) || fraction > diff;
		}
		#endregion

		/// <summary>
		/// Returns the fractional part of the value.
		/// </summary>
		/// <param name="a"></param>
		/// <returns></returns>
		public static double Fraction(double a) {
			// Positive input gives a - (int)a in [0, 1). Otherwise 1 is added: -0.25 gives 0.75,
			// and 0 gives 1.
			return a > 0 ? a - (int)a : a - (int)a + 1;
		}

		#region Face
		/// <summary>
		/// Calculates a face normal based on the given arguments.
		/// </summary>
		/// <param name="v1"></param>
		/// <param name="v2"></param>
		/// <param name="v3"></param>
		/// <returns></returns>
		public static Vector4 CalculateFaceNormal(Vector3 v1, Vector3 v2, Vector3 v3) {
			Vector3 temp = CalculateBasicFaceNormal(v1, v2, v3);
			// The fourth component is -n·v1, so n·p + w = 0 holds for each of the three points.
			return new Vector4(temp.x, temp.y, temp.z, -temp.DotProduct(v1));
		}

		/// <summary>
		/// Calculates a basic face normal based on the given arguments.
		/// </summary>
		/// <param name="v1"></param>
		/// <param name="v2"></param>
		/// <param name="v3"></param>
		/// <returns></returns>
		public static Vector3 CalculateBasicFaceNormal(Vector3 v1, Vector3 v2, Vector3 v3) {
			// Swapping v2 and v3 flips the normal. Collinear or repeated points give a zero-length
			// cross product before normalizing.
			Vector3 normal = (v2 - v1).CrossProduct(v3 - v1);
			normal.Normalize();
			return normal;
		}

		/// <summary>
		/// Calculates a new tangent space based on the face's [0]=normal and UV coordinates.
		/// </summary>
		/// <param name="position1"></param>
		/// <param name="position2"></param>
		/// <param name="position3"></param>
		/// <param name="u1"></param>
		/// <param name="v1"></param>
		/// <param name="u2"></param>
		/// <param name="v2"></param>
		/// <param name="u3"></param>
		/// <param name="v3"></param>
		/// <returns></returns>
		public static Vector3 CalculateTangentSpaceVector(Vector3 position1,
																			  Vector3 position2,
																			  Vector3 position3,
																			  double u1,
																			  double v1,
																			  double u2,
																			  double v2,
																			  double u3,
																			  double v3) {
			//side0 is the vector along one side of the triangle of vertices passed in
			//calculate other sides of triangle
			Vector3 side0 = position1 - position2;
			Vector3 side1 = position3 - position1;

			//cross product
			Vector3 normal = side1.CrossProduct(side0);
			double mag = normal.Normalize();

			//calculate face tangent vector
			//two edges with this form: (v2 - v1) = (s2 - s1) * tangent + (t2 - t1) * binormal
			//creates two linear equations with two unknowns for each coordinate, tangent and bitangent can be easily solved
			double denominator = v1 - v2;
			double nom = (v3 - v1);
			Vector3 tangent = nom * side0 - denominator * side1;
			double tryCatch = tangent.Normalize();

			double tUdenom = u1 - u2;
			nom = (u3 - u1);
			Vector3 tUpoint = nom * side0 - tUdenom * side1;
			tUpoint.Normalize();

			//made sure tangent space is right handed
			if( tangent.CrossProduct(tUpoint).DotProduct(normal) < 0 ) {
				tangent = -tangent;
				tUpoint = -tUpoint;
			}
			return tangent;
		}
		#endregion

		#region Random
		/// <summary>
		/// The Random object is static to ensure that there is always only one random object.
		/// </summary>
		private static readonly Random random = new Random();

		/// <summary>
		/// Returns a random double value in some range.
		/// </summary>
		/// <param name="min"></param>
		/// <param name="max"></param>
		/// <returns></returns>
		public static double RangeRandom(double min, double max) {
			// Linear mapping of [0, 1). With min 2 and max 6 the result lies in [2, 6). If max <
			// min the range is simply reversed.
			return (max - min) * UnitRandom() + min;
		}

		/// <summary>
		/// Returns a random value between 0 and 1. Like 0.981891. 
		/// </summary>
		/// <returns></returns>
		public static double UnitRandom() {
			// Next(Int32.MaxValue) returns 0 to MaxValue - 1, so the result lies in [0, 1) and
			// never reaches 1.
			return random.Next(Int32.MaxValue) / 2147483647.0;
		}

		/// <summary>
		/// Returns a random value between -1 and 1. 
		/// </summary>
		/// <returns></returns>
		public static double SymmetricRandom() {
			// Maps [0, 1) onto [-1, 1).
			return 2.0 * UnitRandom() - 1.0;
		}
		#endregion

		#region Interpolation
		/// <summary>
		/// The static double interpolator that is used by all DoubleInterpolator classes and instances to achieve interpolation.
		/// </summary>
		private static readonly GenericInterpolator<double, DoubleCalculator> doubleInterpolator = new GenericInterpolator<double, DoubleCalculator>();
		/// <summary>
		/// The static Vector2 interpolator that is used by all Vector2Interpolator classes and instances to do the interpolation.
		/// </summary>
		private static readonly GenericInterpolator<Vector2, Vector2Calculator> vector2Interpolator = new GenericInterpolator<Vector2, Vector2Calculator>();

		/// <summary>
		/// The static Vector3Interpolator that is used by all Vector3Interpolator classes and instances to do the interpolation.
		/// </summary>
		private static readonly GenericInterpolator<Vector3, Vector3Calculator> vector3Interpolator = new GenericInterpolator<Vector3, Vector3Calculator>();

		/// <summary>
		/// Gets a reference to the static DoubleInterpolator property.
		/// </summary>
		public static GenericInterpolator<double, DoubleCalculator> DoubleInterpolator {
			get {
				return doubleInterpolator;
			}
		}

		/// <summary>
		/// Gets a reference to the static VectorInterpolator property.
		/// </summary>
		public static GenericInterpolator<Vector2, Vector2Calculator> Vector2Interpolator {
			get {
				return vector2Interpolator;
			}
		}

		/// <summary>
		/// Gets a reference to the static Vector3Interpolator property.
		/// </summary>
		public static GenericInterpolator<Vector3, Vector3Calculator> Vector3Interpolator {
			get {
				return vector3Interpolator;
			}
		}
		#endregion

		#region Tests
		/// <summary>
		/// Checks if a 2D point is within a triangle or left or right of its vectors. Counter clockwise check! 
		/// </summary>
		/// <param name="px"></param>
		/// <param name="py"></param>
		/// <param name="ax"></param>
		/// <param name="ay"></param>
		/// <param name="bx"></param>
		/// <param name="by"></param>
		/// <param name="cx"></param>
		/// <param name="cy"></param>
		/// <returns></returns>
		public static bool PointInTri2D(double px, double py, double ax, double ay, double bx, double by, double cx, double cy) {
			double abx = bx - ax;
			double aby = by - ay;
			double apx = px - bx;
			double apy = py - by;
			// Each test is the sign of a 2D cross product. The point passes only when all three
			// share the first sign, and a zero product counts as non-negative.
			bool sign = abx * apy - aby * apx >= 0;

			double bcx = cx - bx;
			double bcy = cy - by;
			double bpx = px - cx;
			double bpy = py - cy;
			if( (bcx * bpy - bcy * bpx >= 0) != sign ) {
				return false;
			}
			double cax = ax - cx;
			double cay = ay - cy;
			double cpx = px - ax;
			double cpy = py - ay;
			if( (cax * cpy - cay * cpx >= 0) != sign ) {
				return false;
			}
			return true;
		}
		#endregion
		#region Geometry
		/// <summary>
		/// Calculates a 2D point on a ellipse circumference for a angle
		/// </summary>
		/// <param name="radiusX"></param>
		/// <param name="radiusY"></param>
		/// <param name="phi"></param>
		/// <returns></returns>
		public static Vector2 CalculateEllipsePoint(double radiusX, double radiusY, double phi) {
			Vector2 res = new Vector2();
			double radiusX2 = radiusX * radiusX;
			double radiusY2 = radiusY * radiusY;
			double cosPhi = Cos(phi);
			double sinPhi = Sin(phi);
			double cosPhi2 = cosPhi * cosPhi;
			double sinPhi2 = sinPhi * sinPhi;
			double denominator;
			// With a zero radius the formula would divide by zero, so the scale falls back to 1
			// and the point lies on the unit circle.
			if( radiusX2 > 0 && radiusY2 > 0 ) {
				// Polar radius of the ellipse at phi. With radii 2 and 1 and phi 0 this is
				// sqrt(4·1 / (0 + 1·1)) = 2, giving (2, 0).
				denominator = Sqrt(radiusX2 * radiusY2 / (radiusX2 * sinPhi2 + radiusY2 * cosPhi2));
			}
			else {
				denominator = 1;
			}
			res.x = denominator * cosPhi;
			res.y = denominator * sinPhi;
			return res;
		}
		#endregion

		/// <summary>
		/// Calculates the direction of the sun to a certain position on the earth at a specific date and time.
		/// </summary>
		/// <param name="date">The GMT date and time.</param>
		/// <param name="longitude">The position in longitude [RADIANS]</param>
		/// <param name="latitude">The position in latitude [RADIANS]</param>
		/// <returns>The normalized direction vector.</returns>
		public static Vector3 GetSunDirection(DateTime date, double longitude, double latitude) {
			// January and February count as months 13 and 14 of the previous year, so the leap day
			// falls at the end of the counted year.
			int year = date.Month <= 2 ? date.Year - 1 : date.Year;
			int month = date.Month <= 2 ? date.Month + 12 : date.Month;
			double dtest = 10000 * date.Year + 100 * date.Month + date.Day;
			// Dates up to 1582-10-04, encoded as yyyymmdd, use the Julian leap correction. Later
			// dates use the Gregorian 400/100/4 rule.
			int e = dtest <= 15821004 ? -2 + (year + 4716) / 4 - 1179 : year / 400 - year / 100 + year / 4;
			dtest = 365 * year - 679004;
			double dfrac = (date.Hour + date.Minute / 60.0 + date.Second / 3600.0) / 24;
			// Subtracting 51544.5 makes d the days since Modified Julian Date 51544.5 (J2000.0),
			// with the time of day as a fraction.
			double d = dtest + e + (int)(30.6001 * (month + 1)) + date.Day + dfrac - 51544.5;

			//ecliptical Coordinates
			double t = d / 36525;
			// Angles are kept as fractions of a turn and scaled by 2π. Fraction discards whole
			// turns.
			double meanAnomaly = TwoPI * Fraction(0.993133 + 99.997361 * t);
			double equationsOfCenter = 6893 * Math.Sin(meanAnomaly) + 72 * Math.Sin(2 * meanAnomaly);
			// 1296000 is the number of arcseconds in a full circle, which converts the correction
			// terms into turns.
			double lambda = TwoPI * Fraction(0.7859453 + meanAnomaly / TwoPI + (6191.2 * t + equationsOfCenter) / 1296000);
			double sinLambda = Math.Sin(lambda);
			double cosLambda = Math.Cos(lambda);
			double x1 = 0.91748 * sinLambda;
			double y1 = 0.39778 * sinLambda;
			double z1 = Math.Sqrt(1 - y1 * y1);
			double ecliptDecl = DegreesPerRadian * Math.Atan(y1 / z1);
			// Right ascension in hours, moved into [0, 24) below.
			double ecliptRasc = DegreesPerRadian * 48 * Math.Atan(x1 / (cosLambda + z1)) / 360;
			if( ecliptRasc < 0 ) {
				ecliptRasc += 24;
			}

			//Local siderial time
			double long2 = -longitude * 360 / (2 * Math.PI);
			// Floors the Modified Julian Date. The cast truncates toward zero, so negative values need the extra
			// decrement.
			double mjd = d + 51544.5;
			double djd = (int)mjd;
			if( djd > mjd ) {
				djd--;
			}
			dfrac = (mjd - djd) * 24;
			double t2 = (djd - 51544.5) / 36525;
			double tsid = 6.697374558 + 1.0027379093 * dfrac + (8640184.812866 + (0.093104 - 0.0000062 * t2) * t2) * t2 / 3600;
			// Local sidereal time in hours within [0, 24). Dividing by 15 turns degrees into
			// hours.
			double hour = 24 * Fraction((tsid - long2 / 15) / 24);
			// Hour angle in degrees, 15 degrees per hour.
			double localAngle = 15 * (hour - ecliptRasc);

			// Calculate generic equitorial rectangular coordinates A
			double cosLatitude = Math.Cos(latitude);
			double sinLatitude = Math.Sin(latitude);

			double cosEdecl = Math.Cos(ecliptDecl * (2 * Math.PI) / 360);
			double sinEdecl = Math.Sin(ecliptDecl * (2 * Math.PI) / 360);
			double cosLrasc = Math.Cos(localAngle * (2 * Math.PI) / 360);
			double sinLrasc = Math.Sin(localAngle * (2 * Math.PI) / 360);

			double u = cosEdecl * sinLatitude * cosLrasc - sinEdecl * cosLatitude;
			double v = cosEdecl * sinLrasc;
			double w = cosEdecl * cosLatitude * cosLrasc + sinEdecl * sinLatitude;

			double dist = u * u + v * v;

			//And finally, the azimuth and altitude can be computed:
			double az = Math.Atan2(v, u);
			// Brings the azimuth into [0, 2π) before it is mirrored by π - az.
			if( az < 0 ) {
				az += TwoPI;
			}

			az = Math.PI - az;
			double alt = Math.Atan2(w, Math.Sqrt(dist));

			// Builds the vector from altitude and azimuth and normalizes it.
			return new Vector3(-Math.Cos(alt) * Math.Sin(az), Math.Cos(alt) * Math.Cos(az), Math.Sin(alt)).Normalized();
		}

		/// <summary>
		/// Calculates the direction of the moon to a certain position on the earth at a specific date and time.
		/// </summary>
		/// <param name="date">The GMT date and time.</param>
		/// <param name="longitude">The position in longitude [RADIANS]</param>
		/// <param name="latitude">The position in latitude [RADIANS]</param>
		/// <returns>The normalized direction vector.</returns>
		public static Vector3 GetMoonDirection(DateTime date, double longitude, double latitude) {
			int year = date.Month <= 2 ? date.Year - 1 : date.Year;
			int month = date.Month <= 2 ? date.Month + 12 : date.Month;
			double dtest = 10000 * date.Year + 100 * date.Month + date.Day;
			int e = dtest <= 15821004 ? -2 + (year + 4716) / 4 - 1179 : year / 400 - year / 100 + year / 4;
			dtest = 365 * year - 679004;
			double dfrac = (date.Hour + date.Minute / 60.0 + date.Second / 3600.0) / 24;
			// Unlike the sun method, 51544.5 is subtracted on the next line when forming t.
			double dDouble = dtest + e + (int)(30.6001 * (month + 1)) + date.Day + dfrac;

			//ecliptical Coordinates
			double t = (dDouble - 51544.5) / 36525;
			double meanLongitude = Fraction(0.606433 + 1336.855225 * t);
			double meanElongation = TwoPI * Fraction(0.374897 + 1325.55241 * t);
			double meanAnomaly = TwoPI * Fraction(0.993133 + 99.997361 * t);
			double argumentOfLatitude = TwoPI * Fraction(0.827361 + 1236.853086 * t);
			double meanAscendingNode = TwoPI * Fraction(0.259086 + 1342.227825 * t);
			double equationOfCenter = 22640d * Math.Sin(meanElongation) - 4586d * Math.Sin(meanElongation - 2 * argumentOfLatitude) + 2370d * Math.Sin(2 * argumentOfLatitude) + 769d * Math.Sin(2 * meanElongation) - 668d * Math.Sin(meanAnomaly) - 412d * Math.Sin(2 * meanAscendingNode) - 212d * Math.Sin(2 * meanElongation - 2 * argumentOfLatitude) - 206d * Math.Sin(meanElongation + meanAnomaly - 2 * argumentOfLatitude) + 192d * Math.Sin(meanElongation + 2 * argumentOfLatitude) - 165d * Math.Sin(meanAnomaly - 2 * argumentOfLatitude) - 125d * Math.Sin(argumentOfLatitude) - 110d * Math.Sin(meanElongation + meanAnomaly) + 148d * Math.Sin(meanElongation - meanAnomaly) - 55d * Math.Sin(2 * meanAscendingNode - 2 * argumentOfLatitude);
			// 206264.8062 is the number of arcseconds per radian, converting the arcsecond series
			// into radians.
			double trueEclipticalLongitude = meanAscendingNode + (equationOfCenter + 412d * Math.Sin(2 * meanAscendingNode) + 541d * Math.Sin(meanAnomaly)) / 206264.8062;
			double meanAscendingNodeLongitude = meanAscendingNode - 2 * argumentOfLatitude;
			double trueEclipticalLongitudeCorrection = -526d * Math.Sin(meanAscendingNodeLongitude)
													+ 44d * Math.Sin(meanElongation + meanAscendingNodeLongitude)
													- 31d * Math.Sin(-meanElongation + meanAscendingNodeLongitude)
													- 23d * Math.Sin(meanAnomaly + meanAscendingNodeLongitude)
													+ 11d * Math.Sin(-meanAnomaly + meanAscendingNodeLongitude)
													- 25d * Math.Sin(-2d * meanElongation + meanAscendingNode)
													+ 21d * Math.Sin(-meanElongation + meanAscendingNode);
			double sunMeanDistance = TwoPI * Fraction(meanLongitude + equationOfCenter / 1296000);
			double sunHeightCorrection = (18520d * Math.Sin(trueEclipticalLongitude) + trueEclipticalLongitudeCorrection) / 206264.8062;
			double cosSunHeightCorrection = Math.Cos(sunHeightCorrection);
			double u = cosSunHeightCorrection * Math.Cos(sunMeanDistance);
			double v = cosSunHeightCorrection * Math.Sin(sunMeanDistance);
			double w = Math.Sin(sunHeightCorrection);
			double x1 = 0.91748 * v - 0.39778 * w;
			double y1 = 0.39778 * v + 0.91748 * w;
			double z1 = Math.Sqrt(1 - y1 * y1);
			double lunarDeclination = DegreesPerRadian * Math.Atan(y1 / z1);
			// Hours, moved into [0, 24) below. The sidereal-time and horizon steps that follow
			// match GetSunDirection.
			double lunarRightAscension = DegreesPerRadian * 48 * Math.Atan(x1 / (u + z1)) / 360;
			if( lunarRightAscension < 0 ) {
				lunarRightAscension += 24;
			}

			//Local siderial time
			double long2 = -longitude * 360 / (2 * Math.PI);
			double djd = (int)dDouble;
			if( djd > dDouble ) {
				djd--;
			}
			dfrac = (dDouble - djd) * 24;
			double t2 = (djd - 51544.5) / 36525;
			double tsid = 6.697374558 + 1.0027379093 * dfrac + (8640184.812866 + (0.093104 - 0.0000062 * t2) * t2) * t2 / 3600;

			double hour = 24 * Fraction((tsid - long2 / 15) / 24);
			double localAngle = 15 * (hour - lunarRightAscension);

			// Calculate generic equitorial rectangular coordinates A
			double cosLatitude = Math.Cos(latitude);
			double sinLatitude = Math.Sin(latitude);

			double cosEdecl = Math.Cos(lunarDeclination * (2 * Math.PI) / 360);
			double sinEdecl = Math.Sin(lunarDeclination * (2 * Math.PI) / 360);
			double cosLrasc = Math.Cos(localAngle * (2 * Math.PI) / 360);
			double sinLrasc = Math.Sin(localAngle * (2 * Math.PI) / 360);

			u = cosEdecl * sinLatitude * cosLrasc - sinEdecl * cosLatitude;
			v = cosEdecl * sinLrasc;
			w = cosEdecl * cosLatitude * cosLrasc + sinEdecl * sinLatitude;

			double dist = u * u + v * v;

			//And finally, the azimuth and altitude can be computed:
			double az = Math.Atan2(v, u);
			if( az < 0 ) {
				az += TwoPI;
			}
			// Same azimuth convention as GetSunDirection.
			az = Math.PI - az;
			double alt = Math.Atan2(w, Math.Sqrt(dist));
			return new Vector3(-Math.Cos(alt) * Math.Sin(az), Math.Cos(alt) * Math.Cos(az), Math.Sin(alt)).Normalized();
		}

		#region Constants
		public const double PI = 3.1415926535897932384626433832795;
		public const double TwoPI = 2 * PI;
		public const double TwoPi = TwoPI;
		public const double TwoPiD4 = TwoPI / 4;
		public const double FourPI = 4 * PI;
		public const double SquaredPI = PI * PI;
		public const double HalfPI = .5 * PI;

		public const double GeoEps2D = 0.00001;
		public const double GeoEps3D = 0.00001;
		#endregion
	}
}
