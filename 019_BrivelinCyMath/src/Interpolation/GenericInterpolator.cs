using System;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Interpolation
{
	public partial class GenericInterpolator<T, C> where T : new() where C : IInterpolationCalculator<T>, new()
	{
		/// <summary>
		/// Shared calculator instance for all arithmetic on T. One is created per closed generic
		/// type in the static constructor, so C must be stateless for this sharing to hold.
		/// </summary>
		private readonly static C calculator;

		/// <summary>
		/// Cosine easing lookup table with 251 entries, indexed by (int)(250 * percent). Entry k
		/// equals 0.5 - cos(pi * k / 250) / 2, so entry 0 is 0, entry 125 is 0.5 and entry 250 is
		/// 1.
		/// </summary>
		private readonly static double[] cosineTable;

		/// <summary>
		/// Whether Catmull-Rom interpolation treats the values as a closed loop.
		/// </summary>
		public bool LoopClosed;

		/// <summary>
		/// Use lookup tables to speed up calculations.
		/// </summary>
		public bool UseLookupTables = true;

		/// <summary>
		/// Constructor.
		/// </summary>
		public GenericInterpolator()
		{
		}

		/// <summary>
		/// Runs once per closed generic type, before any static member is used, so the table and
		/// calculator are always ready.
		/// </summary>
		static GenericInterpolator()
		{
			// The table must keep exactly 251 entries. A percent of 1.0 maps to index 250, and any
			// percent above 1.0 or below 0 indexes outside the array and throws.
			cosineTable = new double[] { 0, 3.94778980919e-05, 0.00015790535835003, 0.000355263679705398, 0.000631521696991266, 0.000986635785864221, 0.00142054986969303, 0.00193319542841375, 0.00252449150934991, 0.0031943447399958, 0.00394264934276106, 0.00476928715167435, 0.00567412763104297, 0.00665702789606598, 0.00771783273539733, 0.00885637463565569, 0.0100724738078766, 0.0113659382159033, 0.0127365636067114, 0.0141841335426631, 0.0157084194356845, 0.0173091805833631, 0.018986164206957, 0.0207391054913121, 0.0225677276266785, 0.0244717418524232, 0.0264508475026278, 0.0285047320535678, 0.030633071173063, 0.032835528771694, 0.0351117570558743, 0.037461396582771, 0.0398840763170649, 0.0423794136895413, 0.0449470146575022, 0.0475864737669903, 0.0502973742168145, 0.0530792879243682, 0.0559317755932278, 0.0588543867825234, 0.0618466599780683, 0.0649081226652372, 0.0680382914035824, 0.0712366719031739, 0.0745027591026541, 0.0778360372489925,
				0.0812359799789292, 0.0847020504020938, 0.0882337011857864, 0.0918303746414081, 0.0954915028125264, 0.0992165075645619, 0.103004800676082, 0.106855783931691, 0.110768849216488, 0.114743378612105, 0.118778744494276, 0.122874309631948, 0.127029427287909, 0.131243441320913, 0.135515686289294, 0.139845487556047, 0.144232161395357, 0.148675015100576, 0.153173347093598, 0.157726447035656, 0.162333595939488, 0.166994066282874, 0.171707122123522, 0.176472019215278, 0.181288005125655, 0.18615431935465, 0.191070193454833, 0.196034851152698, 0.201047508471241, 0.206107373853764, 0.211213648288867, 0.216365525436622, 0.221562191755906, 0.226802826632866, 0.232086602510502, 0.237412685019352, 0.242780233109247, 0.24818839918212, 0.253636329225855, 0.259123162949143, 0.264648033917334, 0.270210069689257, 0.275808391954984,
				0.281442116674534, 0.287110354217464, 0.292812209503358, 0.298546782143169, 0.304313166581399, 0.3101104522391, 0.315937723657661, 0.321794060643375, 0.327678538412742, 0.333590227738507, 0.339528195096396, 0.345491502812527, 0.351479209211483, 0.357490368765012, 0.363524032241338, 0.369579246855052, 0.375655056417573, 0.381750501488138, 0.38786461952531, 0.393996445038973, 0.400145009742797, 0.406309342707138, 0.412488470512362, 0.418681417402559, 0.424887205439622, 0.431104854657682, 0.437333383217848, 0.443571807563259, 0.449819142574393, 0.456074401724629, 0.462336597236034, 0.468604740235344, 0.474877840910116, 0.481154908665033, 0.487434952278332, 0.493716980058324, 0.5, 0.506283019941677, 0.512565047721669, 0.518845091334968, 0.525122159089885, 0.531395259764657,
				0.537663402763967, 0.543925598275372, 0.550180857425608, 0.556428192436741, 0.562666616782153, 0.56889514534232, 0.575112794560379, 0.581318582597442, 0.587511529487639, 0.593690657292863, 0.599854990257204, 0.606003554961028, 0.612135380474691, 0.618249498511863, 0.624344943582428, 0.630420753144949, 0.636475967758663, 0.642509631234989, 0.648520790788518, 0.654508497187475, 0.660471804903605, 0.666409772261494, 0.672321461587259, 0.678205939356626, 0.68406227634234, 0.689889547760901, 0.695686833418602, 0.701453217856832, 0.707187790496643, 0.712889645782537, 0.718557883325467, 0.724191608045017, 0.729789930310744, 0.735351966082667, 0.740876837050858, 0.746363670774146, 0.751811600817881, 0.757219766890754, 0.762587314980648, 0.767913397489499, 0.773197173367135, 0.778437808244095,
				0.783634474563379, 0.788786351711134, 0.793892626146237, 0.79895249152876, 0.803965148847303, 0.808929806545168, 0.813845680645351, 0.818711994874345, 0.823527980784723, 0.828292877876479, 0.833005933717126, 0.837666404060513, 0.842273552964345, 0.846826652906403, 0.851324984899425, 0.855767838604643, 0.860154512443954, 0.864484313710706, 0.868756558679088, 0.872970572712092, 0.877125690368052, 0.881221255505725, 0.885256621387895, 0.889231150783512, 0.89314421606831, 0.896995199323918, 0.900783492435439, 0.904508497187474, 0.908169625358592, 0.911766298814214, 0.915297949597907, 0.918764020021071, 0.922163962751008, 0.925497240897347, 0.928763328096826, 0.931961708596418, 0.935091877334763, 0.938153340021932, 0.941145613217477, 0.944068224406773, 0.946920712075632, 0.949702625783186,
				0.95241352623301, 0.955052985342498, 0.957620586310459, 0.960115923682936, 0.962538603417229, 0.964888242944126, 0.967164471228306, 0.969366928826937, 0.971495267946432, 0.973549152497373, 0.975528258147577, 0.977432272373322, 0.979260894508688, 0.981013835793043, 0.982690819416637, 0.984291580564316, 0.985815866457337, 0.987263436393289, 0.988634061784097, 0.989927526192124, 0.991143625364345, 0.992282167264603, 0.993342972103934, 0.994325872368957, 0.995230712848326, 0.996057350657239, 0.996805655260004, 0.99747550849065, 0.998066804571586, 0.998579450130307, 0.999013364214136, 0.999368478303009, 0.999644736320295, 0.99984209464165, 0.999960522101908, 1 };

			calculator = new C();
		}

		/// <summary>
		/// Interpolates a result between two values based on the passed in type of interpolation.
		/// </summary>
		/// <param name="value1">The first value.</param>
		/// <param name="value2">The second value.</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <param name="interpolationType">The type of interpolation.</param>
		/// <returns>The interpolated result.</returns>
		public T Interpolate(T value1, T value2, double percent, InterpolationType interpolationType)
		{
			// Bezier and CatmullRom need more than two points, so with only a pair they fall back
			// to a straight linear blend.
			switch (interpolationType)
			{
				case InterpolationType.Linear:
					return Linear(value1, value2, percent);

				case InterpolationType.Cosine:
					return Cosine(value1, value2, percent);

				case InterpolationType.Bezier:
					return Linear(value1, value2, percent);

				case InterpolationType.CatmullRom:
					return Linear(value1, value2, percent);
			}
			// Reached only for an InterpolationType value without a case above.
			throw new NotImplementedException(A.QW.L(2642));
		}

		public T Interpolate(ArraySegment<T> values, double percent, InterpolationType interpolationType)
		{
			return Interpolate(values, percent, interpolationType, InterpolationQuality.Fast);
		}

		public T Interpolate(T[] values, double percent, InterpolationType interpolationType)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return Interpolate(ds, percent, interpolationType, InterpolationQuality.Fast);
		}

		/// <summary>
		/// Hermite has no case here, because it needs a separate tangent series and so throws
		/// NotImplementedException.
		/// </summary>
		public T Interpolate(ArraySegment<T> values, double percent, InterpolationType interpolationType, InterpolationQuality quality)
		{
			switch (interpolationType)
			{
				case InterpolationType.Linear:
					if (quality == InterpolationQuality.Accurate)
					{
						return LinearAccurate(values, percent);
					}
					return LinearFast(values, percent);

				case InterpolationType.Cosine:
					if (quality == InterpolationQuality.Accurate)
					{
						return CosineAccurate(values, percent);
					}
					return CosineFast(values, percent);

				case InterpolationType.Bezier:
					return Bezier(values, percent);

				case InterpolationType.CatmullRom:
					return CatmullRom(values, percent);
			}
			throw new NotImplementedException(A.QW.L(2642));
		}

		public T Interpolate(T[] values, double percent, InterpolationType interpolationType, InterpolationQuality quality)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return Interpolate(ds, percent, interpolationType, quality);
		}

		public void InterpolateArrays(T[] results, T[] values1, T[] values2, double percent, InterpolationType interpolationType)
		{
			ArraySegment<T> t0 = new ArraySegment<T>(values1);
			ArraySegment<T> t1 = new ArraySegment<T>(values2);
			ArraySegment<T> t2 = new ArraySegment<T>(results);
			InterpolateArrays(ref t2, t0, t1, percent, interpolationType);
		}

		/// <summary>
		/// Interpolates a result between two values based on the passed in type of interpolation.
		/// </summary>
		/// <param name="results">On output, Interpolated results</param>
		/// <param name="values1">First set of values</param>
		/// <param name="values2">Second set of values</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <param name="interpolationType">The type of interpolation.</param>
		public void InterpolateArrays(ref T[] results, T[] values1, T[] values2, double percent, InterpolationType interpolationType)
		{
			ArraySegment<T> t0 = new ArraySegment<T>(values1);
			ArraySegment<T> t1 = new ArraySegment<T>(values2);
			// A null results array is allocated to match values1. A non-null array that is too
			// short or too long is rejected by the segment overload instead.
			if (results == null)
			{
				results = new T[values1.Length];
			}
			ArraySegment<T> t2 = new ArraySegment<T>(results);
			InterpolateArrays(ref t2, t0, t1, percent, interpolationType);
			// Hands the array back through the ref parameter, so a caller who passed null receives
			// the new array.
			results = t2.Array;
		}

		/// <summary>
		/// Interpolates a result between two values based on the passed in type of interpolation.
		/// </summary>
		/// <param name="results">On output, Interpolated results</param>
		/// <param name="values1">First set of values</param>
		/// <param name="values2">Second set of values</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <param name="interpolationType">The type of interpolation.</param>
		public void InterpolateArrays(ref ArraySegment<T> results, ArraySegment<T> values1, ArraySegment<T> values2, double percent, InterpolationType interpolationType)
		{
			// Both inputs must be the same length, and results must match them. Nothing is written
			// until both checks pass.
			if (values1.Count != values2.Count)
			{
				throw new InterpolationException(A.QW.L(2737));
			}
			if (results.Count != values1.Count)
			{
				throw new InterpolationException(A.QW.L(2808));
			}
			for (int index = 0; index < values1.Count; ++index)
			{
				results.Array[results.Offset + index] = Interpolate(values1.Array[values1.Offset + index], values2.Array[values2.Offset + index], percent, interpolationType);
			}
		}

		/// <summary>
		/// Sums the calculator's distance between each pair of neighbouring points. An empty or
		/// single-point segment gives 0.
		/// </summary>
		public double ComputeArcLength(ArraySegment<T> values)
		{
			double arcLength = 0.0;

			for (int i = values.Offset + 1; i < values.Offset + values.Count; ++i)
			{
				arcLength += calculator.IntervalSize(values.Array[i - 1], values.Array[i]);
			}
			return arcLength;
		}

		public double ComputeArcLength(T[] values)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return ComputeArcLength(ds);
		}

		/// <summary>
		/// Returns the linear interpolation between two values.
		/// </summary>
		/// <param name="value1">The first value.</param>
		/// <param name="value2">The second value.</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <returns>The interpolated value.</returns>
		public T Linear(T value1, T value2, double percent)
		{
			// value1 + (value2 - value1) * percent. A percent outside 0..1 extrapolates, because
			// nothing clamps it.
			return calculator.Add(value1, calculator.Scale(calculator.Subtract(value2, value1), percent));
		}

		/// <summary>
		/// Fast interpolation for a list of values, equally spaced. Using fast techniques, this function will compute the
		/// results by: [percent * n - 1], where n is the length of the array of values and [] is the floor operator.
		/// percent, in this case, must be greater than 0 and less than 1.
		/// </summary>
		/// <param name="values">List of values</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <returns>the interpolated value.</returns>
		public T LinearFast(T[] values, double percent)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return LinearFast(ds, percent);
		}

		/// <summary>
		/// Fast interpolation for a list of values, equally spaced. Using fast techniques, this function will compute the
		/// results by: [percent * n - 1], where n is the length of the array of values and [] is the floor operator.
		/// percent, in this case, must be greater than 0 and less than 1.
		/// </summary>
		/// <param name="values">List of values</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <returns>the interpolated value.</returns>
		public T LinearFast(ArraySegment<T> values, double percent)
		{
			// The single-value check comes before the percent checks, so a lone value is returned
			// for any percent.
			if (values.Count == 1)
			{
				return values.Array[values.Offset];
			}
			else if (percent >= 1.0)
			{
				return values.Array[values.Offset + values.Count - 1];
			}
			else if (percent <= 0.0)
			{
				return values.Array[values.Offset];
			}
			else if (values.Count == 2)
			{
				return Linear(values.Array[values.Offset], values.Array[values.Offset + 1], percent);
			}
			else
			{
				// Maps percent onto the Count - 1 equal spans and keeps the fraction within one
				// span. For example, with 5 values and percent 0.6: f = 2.4, so this blends
				// values[2] to values[3] at 0.4. Because percent < 1 here, i0 + 1 stays in range.
				double f = percent * (values.Count - 1);
				int i0 = (int)f;
				percent = f - i0;
				return Linear(values.Array[values.Offset + i0], values.Array[values.Offset + i0 + 1], percent);
			}
		}

		/// <summary>
		/// Accurately computes the linear interpolation of an array of values.
		/// Accurately computes the Euclidean path-length of the points and finds the (lineary)
		/// interpolated point along the path as specified by the value.
		/// 
		/// If the points are logically spaced out over a path as specified by the value,
		/// this method will yield accurate results.
		/// 
		/// If the points are not spaced out over the path, this method will result in
		/// an acceptable - possibily imperceptible - error in interpolation.
		/// 
		/// This is a linear interpolation and will result in sharp edges when specifying passed-through values.
		/// </summary>
		/// <param name="values">List of values to compute the path-length and interpolate from.</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1. This value is lineary scaled against the euclidean path-length.</param>
		/// <returns>the interpolated value.</returns>
		public T LinearAccurate(T[] values, double percent)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return LinearAccurate(ds, percent);
		}

		/// <summary>
		/// Accurately computes the linear interpolation of an array of values.
		/// Accurately computes the Euclidean path-length of the points and finds the (lineary)
		/// interpolated point along the path as specified by the value.
		/// 
		/// If the points are logically spaced out over a path as specified by the value,
		/// this method will yield accurate results.
		/// 
		/// If the points are not spaced out over the path, this method will result in
		/// an acceptable - possibily imperceptible - error in interpolation.
		/// 
		/// This is a linear interpolation and will result in sharp edges when specifying passed-through values.
		/// </summary>
		/// <param name="values">List of values to compute the path-length and interpolate from.</param>
		/// <param name="arcLength">The euclidean length to the path specified by the values.
		/// This is useful for cases where ComputeArcLengths has already been called.</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1. This value is linearly scaled against the euclidean path-length.</param>
		/// <returns>the interpolated value.</returns>
		public T LinearAccurate(T[] values, double arcLength, double percent)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return LinearAccurate(ds, arcLength, percent);
		}

		/// <summary>
		/// Accurately computes the linear interpolation of an array of values.
		/// Accurately computes the Euclidean path-length of the points and finds the (linearly)
		/// interpolated point along the path as specified by the value.
		/// 
		/// If the points are logically spaced out over a path as specified by the value,
		/// this method will yield accurate results.
		/// 
		/// If the points are not spaced out over the path, this method will result in
		/// an acceptable - possibily imperceptible - error in interpolation.
		/// 
		/// This is a linear interpolation and will result in sharp edges when specifying passed-through values.
		/// </summary>
		/// <param name="values">List of values to compute the path-length and interpolate from.</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1. This value is linearly scaled against the euclidean path-length.</param>
		/// <returns>the interpolated value.</returns>
		public T LinearAccurate(ArraySegment<T> values, double percent)
		{
			// With 2 values, the path length equals the chord, so a plain linear blend gives the
			// same result without measuring.
			if (values.Count == 1)
			{
				return values.Array[values.Offset];
			}
			else if (values.Count == 2)
			{
				return Linear(values.Array[values.Offset], values.Array[values.Offset + 1], percent);
			}
			else
			{
				double arcLength = ComputeArcLength(values);
				return LinearAccurate(values, arcLength, percent);
			}
		}

		/// <summary>
		/// Accurately computes the linear interpolation of an array of values.
		/// Accurately computes the Euclidean path-length of the points and finds the (linearly)
		/// interpolated point along the path as specified by the value.
		/// 
		/// If the points are logically spaced out over a path as specified by the value,
		/// this method will yield accurate results.
		/// 
		/// If the points are not spaced out over the path, this method will result in
		/// an acceptable - possibily imperceptible - error in interpolation.
		/// 
		/// This is a linear interpolation and will result in sharp edges when specifying passed-through values.
		/// </summary>
		/// <param name="values">List of values to compute the path-length and interpolate from.</param>
		/// <param name="arcLength">The euclidean length to the path specified by the values.
		/// This is useful for cases where ComputeArcLengths has already been called.</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1. This value is lineraly scaled against the euclidean path-length.</param>
		/// <returns>the interpolated value.</returns>
		public T LinearAccurate(ArraySegment<T> values, double arcLength, double percent)
		{
			if (values.Count == 1)
			{
				return values.Array[values.Offset];
			}
			else if (percent >= 1.0)
			{
				return values.Array[values.Offset + values.Count - 1];
			}
			else if (percent <= 0.0)
			{
				return values.Array[values.Offset];
			}
			else if (values.Count == 2)
			{
				return Linear(values.Array[values.Offset], values.Array[values.Offset + 1], percent);
			}
			else
			{
				// distance is the target length along the path. The loop then walks the spans
				// until the running length reaches it.
				double distance = percent * arcLength;
				double linearIntervalSize = 0;
				arcLength = 0.0;
				int i;
				for (i = values.Offset + 1; i < values.Offset + values.Count; ++i)
				{
					linearIntervalSize = calculator.IntervalSize(values.Array[i - 1], values.Array[i]);
					arcLength += linearIntervalSize;
					if (arcLength >= distance)
						break;
				}

				// The loop ran off the end, which happens when rounding leaves the total just
				// under distance. In that case the last value is used.
				if (i == values.Offset + values.Count)
				{
					i--;
					percent = 1.0f;
				}
				else
				{
					// Converts the running total back into an offset within the span that was
					// found. For example, spans of 3 and 5 with distance 4 give total 8, then 4 -
					// 8 + 5 = 1, so percent = 1/5. A zero-length span uses percent 0.
					distance -= arcLength;
					distance += linearIntervalSize;
					percent = linearIntervalSize > 0.0 ? (distance / linearIntervalSize) : 0.0;
				}

				return Linear(values.Array[i - 1], values.Array[i], percent);
			}
		}

		/// <summary>
		/// Returns the cosine interpolation between two values.
		/// </summary>
		/// <param name="value1">The first value.</param>
		/// <param name="value2">The second value.</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <returns>The interpolated value.</returns>
		public T Cosine(T value1, T value2, double percent)
		{
			double factor;
			if (UseLookupTables)
			{
				// Truncation snaps percent to steps of 1/250. Percent must lie in 0..1, or the
				// index leaves the table.
				factor = cosineTable[(int)(250 * percent)];
			}
			else
			{
				// Same curve as the table, 0 at 0, 0.5 at 0.5 and 1 at 1. It eases in and out
				// without clamping percent.
				factor = 0.5 + Math.Cos(Math.PI + Math.PI * percent) / 2.0;
			}
			return Linear(value1, value2, factor);
		}

		/// <summary>
		/// Fast interpolation for a list of values, equally spaced. Using fast techniques, this function will compute the
		/// results by: [percent * n - 1], where n is the length of the array of values and [] is the floor operator.
		/// percent, in this case, must be greater than 0 and less than 1.
		/// </summary>
		/// <param name="values">List of values</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <returns>the interpolated value.</returns>
		public T CosineFast(T[] values, double percent)
		{
			// The cosine curve reshapes percent before the position is looked up in the series, so
			// easing applies to the whole path rather than to each span.
			double fpercent;
			if (UseLookupTables)
			{
				fpercent = cosineTable[(int)(250 * percent)];
			}
			else
			{
				fpercent = 0.5 + Math.Cos(Math.PI + Math.PI * percent) / 2.0;
			}
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return LinearFast(ds, fpercent);
		}

		/// <summary>
		/// Fast interpolation for a list of values, equally spaced. Using fast techniques, this function will compute the
		/// results by: [percent * n - 1], where n is the length of the array of values and [] is the floor operator.
		/// percent, in this case, must be greater than 0 and less than 1.
		/// </summary>
		/// <param name="values">List of values</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <returns>the interpolated value.</returns>
		public T CosineFast(ArraySegment<T> values, double percent)
		{
			double fpercent;
			if (UseLookupTables)
			{
				fpercent = cosineTable[(int)(250 * percent)];
			}
			else
			{
				fpercent = 0.5 + Math.Cos(Math.PI + Math.PI * percent) / 2.0;
			}
			return LinearFast(values, fpercent);
		}

		/// <summary>
		/// Eases percent first, then walks the path by measured length. The range rule for the
		/// table index applies here as well.
		/// </summary>
		public T CosineAccurate(T[] values, double percent)
		{
			double fpercent;
			if (UseLookupTables)
			{
				fpercent = cosineTable[(int)(250 * percent)];
			}
			else
			{
				fpercent = 0.5 + Math.Cos(Math.PI + Math.PI * percent) / 2.0;
			}
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return LinearAccurate(ds, fpercent);
		}

		public T CosineAccurate(ArraySegment<T> values, double percent)
		{
			double fpercent;
			if (UseLookupTables)
			{
				fpercent = cosineTable[(int)(250 * percent)];
			}
			else
			{
				fpercent = 0.5 + Math.Cos(Math.PI + Math.PI * percent) / 2.0;
			}
			return LinearAccurate(values, fpercent);
		}

		public T CosineAccurate(T[] values, double arcLength, double percent)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			double fpercent;
			if (UseLookupTables)
			{
				fpercent = cosineTable[(int)(250 * percent)];
			}
			else
			{
				fpercent = 0.5 + Math.Cos(Math.PI + Math.PI * percent) / 2.0;
			}
			return LinearAccurate(ds, arcLength, fpercent);
		}

		public T CosineAccurate(ArraySegment<T> values, double arcLength, double percent)
		{
			double fpercent;
			if (UseLookupTables)
			{
				fpercent = cosineTable[(int)(250 * percent)];
			}
			else
			{
				fpercent = 0.5 + Math.Cos(Math.PI + Math.PI * percent) / 2.0;
			}
			return LinearAccurate(values, arcLength, fpercent);
		}

		/// <summary>
		/// Returns the quadratic bezier interpolation between two values with a control point.
		/// This is a curved interpolation.
		/// </summary>
		/// <param name="value1">The first value.</param>
		/// <param name="value2">The second value.</param>
		/// <param name="value3">The third (control) value.</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <returns>The interpolated value.</returns>
		public T Bezier(T value1, T value2, T value3, double percent)
		{
			// Quadratic Bernstein weights (1-t)^2, 2t(1-t) and t^2. They add up to 1, so the curve
			// passes through value1 at 0 and value3 at 1. The control point is value2, the middle
			// argument, even though the documentation calls value3 the control.
			double percent2 = percent * percent;
			double invpercent = 1.0 - percent;
			double invpercent2 = invpercent * invpercent;
			return calculator.Add(calculator.Add(calculator.Scale(value1, invpercent2), calculator.Scale(value2, 2.0 * invpercent * percent)), calculator.Scale(value3, percent2));
		}

		/// <summary>
		/// Returns the cubic bezier interpolation between two values with two control points.
		/// This is a curved interpolation.
		/// </summary>
		/// <param name="value1">The first value.</param>
		/// <param name="value2">The second value.</param>
		/// <param name="value3">The third (control) value.</param>
		/// <param name="value4">The fourth (control) value.</param>
		/// <param name="percent">The scalar for interpolation, should be between 0 and 1.</param>
		/// <returns>The interpolated value.</returns>
		public T Bezier(T value1, T value2, T value3, T value4, double percent)
		{
			// Cubic Bernstein weights that add up to 1. The curve touches value1 and value4, and
			// the middle two values pull it without lying on it.
			double invpercent = 1.0 - percent;
			double invpercent3 = invpercent * invpercent * invpercent;
			double percent3 = percent * percent * percent;
			return calculator.Add(calculator.Add(calculator.Scale(value1, invpercent3), calculator.Scale(value2, 3.0 * percent * invpercent * invpercent)), calculator.Add(calculator.Scale(value3, 3 * percent * percent
				* invpercent), calculator.Scale(value4, percent3)));
		}

		public T Bezier(ArraySegment<T> values, double percent)
		{
			if (values.Count == 1)
			{
				return values.Array[values.Offset];
			}
			else if (values.Count == 2)
			{
				return Linear(values.Array[values.Offset], values.Array[values.Offset + 1], percent);
			}
			else if (values.Count == 3)
			{
				return Bezier(values.Array[values.Offset], values.Array[values.Offset + 1], values.Array[values.Offset + 2], percent);
			}
			else if (values.Count == 4)
			{
				return Bezier(values.Array[values.Offset], values.Array[values.Offset + 1], values.Array[values.Offset + 2], values.Array[values.Offset + 3], percent);
			}
			else if (percent >= 1.0)
			{
				return values.Array[values.Offset + values.Count - 1];
			}
			else
			{
				// A general Bezier of degree n = Count - 1 built from Bernstein weights C(n,i) t^i
				// (1-t)^(n-i). The result starts from new T(), so T's default value must act as
				// the additive zero.
				int n = values.Count - 1;

				T result = new T();

				double b;
				double t = 1.0;
				// (1-t)^n, divided down by (1-t) each step, so that step i holds (1-t)^(n-i).
				double omt = Math.Pow(1 - percent, n);
				for (int i = 0; i <= n; ++i)
				{
					int n2 = n;
					int k = i;
					int n3 = n - i;
					b = t * omt;
					t *= percent;
					omt /= (1.0 - percent);
					// Builds C(n,i) by alternately multiplying by n! and dividing by i! and
					// (n-i)!, which keeps intermediate values small. For example, n=4 and i=2 give
					// 4*3 / 2 * 2 / 2 = 6.
					while (n2 >= 1)
					{
						b *= n2;
						n2--;
						if (k > 1)
						{
							b /= k;
							k--;
						}
						if (n3 > 1)
						{
							b /= n3;
							n3--;
						}
					}
					result = calculator.Add(result, calculator.Scale(values.Array[values.Offset + i], b));
				}
				return result;
			}
		}

		public T Bezier(T[] values, double percent)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return Bezier(ds, percent);
		}

		public T Hermite(T value1, T value2, T tangent1, T tangent2, double percent)
		{
			double percent2 = percent * percent;
			double percent3 = percent2 * percent;
			// Cubic Hermite basis h00, h01, h10 and h11. The tangents are weighted as given, with
			// no scaling by span length.
			return calculator.Add(calculator.Add(calculator.Scale(value1, 2.0 * percent3 - 3.0 * percent2 + 1.0), calculator.Scale(value2, -2.0 * percent3 + 3.0 * percent2)), calculator.Add(calculator.Scale(tangent1, percent3
				- 2.0 * percent2 + percent), calculator.Scale(tangent2, percent3 - percent2)));
		}

		public T Hermite(ArraySegment<T> values, ArraySegment<T> tangents, double percent)
		{
			if (values.Count == 1)
			{
				return values.Array[values.Offset];
			}
			else if (percent >= 1.0)
			{
				return values.Array[values.Offset + values.Count - 1];
			}
			else if (percent <= 0.0)
			{
				return values.Array[values.Offset];
			}
			else if (values.Count != tangents.Count)
			{
				throw new ArgumentException(A.QW.L(2921));
			}
			else
			{
				int i;
				// Same span selection as LinearFast. Each span i uses tangents i and i+1.
				double f = percent * (values.Count - 1);
				i = (int)f;
				percent = f - i;
				return Hermite(values.Array[values.Offset + i], values.Array[values.Offset + i + 1], tangents.Array[tangents.Offset + i], tangents.Array[tangents.Offset + i + 1], percent);
			}
		}

		public T Hermite(T[] values, T[] tangents, double percent)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			ArraySegment<T> ds1 = new ArraySegment<T>(tangents);
			return Hermite(ds, ds1, percent);
		}

		public T Hermite(ArraySegment<T> values, T[] tangents, double percent)
		{
			ArraySegment<T> ds = new ArraySegment<T>(tangents);
			return Hermite(values, ds, percent);
		}

		public T[] ComputeCatmullTangents(T[] values, bool handleClosed)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return ComputeCatmullTangents(ds, handleClosed);
		}

		public T CatmullRom(T[] values, double percent, bool handleClosed)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return CatmullRom(ds, percent, handleClosed);
		}

		public T CatmullRom(ArraySegment<T> values, double percent)
		{
			// Uses the LoopClosed field to decide whether the series wraps around.
			return CatmullRom(values, percent, LoopClosed);
		}

		public T CatmullRom(T[] values, double percent)
		{
			ArraySegment<T> ds = new ArraySegment<T>(values);
			return CatmullRom(ds, percent, LoopClosed);
		}
	}
}
