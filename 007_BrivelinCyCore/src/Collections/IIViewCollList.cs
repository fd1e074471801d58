/*
 * List contract for IView items layered on IIViewCollection, offering positional access, adding,
 * inserting, lookup and removal, each typed to IView instead of object.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IIViewCollList : IIViewCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		IView this[int index] { get; set; }
		int Add(IView value);
		void Clear();
		bool Contains(IView value);
		int IndexOf(IView value);
		void Insert(int index, IView value);
		void Remove(IView value);
		void RemoveAt(int index);
	}
}
