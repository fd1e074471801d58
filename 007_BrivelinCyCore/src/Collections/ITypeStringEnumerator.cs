/*
 * Enumerator over TypeStringPair entries, giving the current item as pairs via Current and Entry,
 * or split into a Type Key and a String Value.
 */
#region Using directives

using System;
using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ITypeStringEnumerator.
	/// </summary>
	public interface ITypeStringEnumerator
	{
		TypeStringPair Current { get; }
		TypeStringPair Entry { get; }
		Type Key { get; }
		String Value { get; }
		bool MoveNext();
		void Reset();
	}
}
