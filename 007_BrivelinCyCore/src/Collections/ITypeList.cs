/*
 * List contract for System.Type items on ITypeCollection, with an indexer, Add, Clear, Contains,
 * IndexOf, Insert, Remove and RemoveAt.
 */
#region Using directives

using System;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface ITypeList : ITypeCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		Type this[int index] { get; set; }
		int Add(Type value);
		void Clear();
		bool Contains(Type value);
		int IndexOf(Type value);
		void Insert(int index, Type value);
		void Remove(Type value);
		void RemoveAt(int index);
	}
}
