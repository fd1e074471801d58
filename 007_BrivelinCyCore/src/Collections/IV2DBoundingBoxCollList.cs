/*
 * List contract for V2DBoundingBox items extending IV2DBoundingBoxCollection with indexed get and
 * set, Add, Clear, Contains, IndexOf, Insert, Remove and RemoveAt, each typed to V2DBoundingBox.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IV2DBoundingBoxCollList : IV2DBoundingBoxCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		V2DBoundingBox this[int index] { get; set; }
		int Add(V2DBoundingBox value);
		void Clear();
		bool Contains(V2DBoundingBox value);
		int IndexOf(V2DBoundingBox value);
		void Insert(int index, V2DBoundingBox value);
		void Remove(V2DBoundingBox value);
		void RemoveAt(int index);
	}
}
