/*
 * Dictionary contract keyed by System.Type with String values; it enumerates TypeStringPair
 * entries and offers Keys as an ITypeCollection and Values as an IStringCollection.
 */
#region Using directives

using System;
using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ITypeStringDictionary.
	/// </summary>
	public interface ITypeStringDictionary : ITypeStringCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		String this[Type key] { get; set; }
		ITypeCollection Keys { get; }
		IStringCollection Values { get; }
		void Add(Type key, String value);
		void Clear();
		bool Contains(Type key);
		void Remove(Type key);
	}
}
