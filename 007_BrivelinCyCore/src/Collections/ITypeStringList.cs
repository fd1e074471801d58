/*
 * Ordered list of TypeStringPair entries on ITypeStringCollection; unlike ITypeStringDictionary,
 * entries are reached by integer index, and Add, Contains, IndexOf and Remove take whole pairs
 * rather than Type keys.
 */
#region Using directives

using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ITypeStringList.
	/// </summary>
	public interface ITypeStringList : ITypeStringCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		TypeStringPair this[int index] { get; set; }
		int Add(TypeStringPair entry);
		void Clear();
		bool Contains(TypeStringPair entry);
		int IndexOf(TypeStringPair entry);
		void Insert(int index, TypeStringPair entry);
		void Remove(TypeStringPair entry);
		void RemoveAt(int index);
	}
}
