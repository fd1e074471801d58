/*
 * Dictionary contract mapping string keys to object values; its collection side enumerates
 * StringObjectPair entries, while Keys and Values expose keys and values as separate typed
 * collections.
 */
#region Using directives

using System;
using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IStringObjectDictionary.
	/// </summary>
	public interface IStringObjectDictionary : IStringObjectCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		Object this[string key] { get; set; }
		IStringCollection Keys { get; }
		IObjectCollection Values { get; }
		void Add(string key, Object value);
		void Clear();
		bool Contains(string key);
		void Remove(string key);
	}
}
