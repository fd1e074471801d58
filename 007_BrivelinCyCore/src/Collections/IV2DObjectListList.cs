#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// List contract over V2DObjectList items extending IV2DObjectListCollection with indexed get
	/// and set, Add, Clear, Contains, IndexOf, Insert, Remove and RemoveAt, each typed to
	/// V2DObjectList.
	/// </summary>
	public interface IV2DObjectListList : IV2DObjectListCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		V2DObjectList this[int index] { get; set; }
		int Add(V2DObjectList value);
		void Clear();
		bool Contains(V2DObjectList value);
		int IndexOf(V2DObjectList value);
		void Insert(int index, V2DObjectList value);
		void Remove(V2DObjectList value);
		void RemoveAt(int index);
	}
}
