/*
 * List contract for Tool items on IToolCollection, adding indexed access, insertion, lookup and
 * removal by value or index, typed to Tool.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IToolList : IToolCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		Tool this[int index] { get; set; }
		int Add(Tool value);
		void Clear();
		bool Contains(Tool value);
		int IndexOf(Tool value);
		void Insert(int index, Tool value);
		void Remove(Tool value);
		void RemoveAt(int index);
	}
}
