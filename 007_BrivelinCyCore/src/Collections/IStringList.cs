/*
 * List contract for String items on IStringCollection, providing an indexer plus adding,
 * inserting, searching and removing strings by value or by position.
 */
#region Using directives

using System;
using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IStringList : IStringCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		String this[int index] { get; set; }

		int Add(String value);
		void Clear();
		bool Contains(String value);
		int IndexOf(String value);
		void Insert(int index, String value);
		void Remove(String value);
		void RemoveAt(int index);

	}
}
