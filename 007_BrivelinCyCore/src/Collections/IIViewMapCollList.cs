/*
 * Editable list contract for IViewMap items on top of IIViewMapCollection, covering indexed
 * access, Add, Insert, Contains, IndexOf and removal by value or index.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IIViewMapCollList : IIViewMapCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		IViewMap this[int index] { get; set; }
		int Add(IViewMap value);
		void Clear();
		bool Contains(IViewMap value);
		int IndexOf(IViewMap value);
		void Insert(int index, IViewMap value);
		void Remove(IViewMap value);
		void RemoveAt(int index);
	}
}
