/*
 * Enumerator shape for BMeasureLine items, advanced with MoveNext, rewound with Reset and read
 * through a BMeasureLine-typed Current.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Measurement;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IMeasureLineEnumerator.
	/// </summary>
	public interface IMeasureLineEnumerator
	{
		BMeasureLine Current { get; }
		bool MoveNext();
		void Reset();
	}
}
