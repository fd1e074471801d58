/*
 * List contract for ViewMan items on IViewManCollection, offering positional access, adding,
 * inserting, searching and removing by value or index, typed to ViewMan.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IViewManCollList : IViewManCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		ViewMan this[int index] { get; set; }
		int Add(ViewMan value);
		void Clear();
		bool Contains(ViewMan value);
		int IndexOf(ViewMan value);
		void Insert(int index, ViewMan value);
		void Remove(ViewMan value);
		void RemoveAt(int index);
	}
}
