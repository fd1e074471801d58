#region Using directives

using System;
using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IGuidEnumerator.
	/// </summary>
	public interface IGuidEnumerator
	{
		System.Guid Current { get; }
		bool MoveNext();
		void Reset();
	}
}
