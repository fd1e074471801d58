/*
 * Enumerator over StringObjectPair entries, exposing the current item both as pairs, through
 * Current and Entry, and split into a string Key and an object Value.
 */
#region Using directives

using System;
using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IStringObjectEnumerator.
	/// </summary>
	public interface IStringObjectEnumerator
	{
		StringObjectPair Current { get; }
		StringObjectPair Entry { get; }
		string Key { get; }
		Object Value { get; }
		bool MoveNext();
		void Reset();
	}
}
