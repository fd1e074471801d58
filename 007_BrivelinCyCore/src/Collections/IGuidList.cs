/*
 * Extends the Guid collection contract with list-style editing: reading and writing by position,
 * adding, inserting, searching and removing Guid values.
 */
#region Using directives

using System;
using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IGuidList : IGuidCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		System.Guid this[int index] { get; set; }
		int Add(System.Guid value);
		void Clear();
		bool Contains(System.Guid value);
		int IndexOf(System.Guid value);
		void Insert(int index, System.Guid value);
		void Remove(System.Guid value);
		void RemoveAt(int index);
	}
}
