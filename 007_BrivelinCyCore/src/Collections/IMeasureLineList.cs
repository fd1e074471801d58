/*
 * List contract for BMeasureLine items extending IMeasureLineCollection with positional get and
 * set, Add returning an int, Insert, Contains, IndexOf, Remove and RemoveAt.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Measurement;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IMeasureLineList : IMeasureLineCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		BMeasureLine this[int index] { get; set; }
		int Add(BMeasureLine value);
		void Clear();
		bool Contains(BMeasureLine value);
		int IndexOf(BMeasureLine value);
		void Insert(int index, BMeasureLine value);
		void Remove(BMeasureLine value);
		void RemoveAt(int index);
	}
}
