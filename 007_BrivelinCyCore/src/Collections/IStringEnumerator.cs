#region Using directives

using System;
using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IStringEnumerator.
	/// </summary>
	public interface IStringEnumerator
	{
		String Current { get; }
		bool MoveNext();
		void Reset();
	}
}
