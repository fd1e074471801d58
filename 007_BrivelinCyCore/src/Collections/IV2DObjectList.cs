/*
 * List contract for V2DObject items built on IV2DObjectCollList, adding positional get and set,
 * Add, Clear, Contains, IndexOf, Insert, Remove and RemoveAt.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IV2DObjectList : IV2DObjectCollList
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		V2DObject this[int index] { get; set; }
		int Add(V2DObject value);
		void Clear();
		bool Contains(V2DObject value);
		int IndexOf(V2DObject value);
		void Insert(int index, V2DObject value);
		void Remove(V2DObject value);
		void RemoveAt(int index);
	}
}
