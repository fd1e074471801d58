#region Using directives

using System;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ITypeEnumerator.
	/// </summary>
	public interface ITypeEnumerator
	{
		Type Current { get; }
		bool MoveNext();
		void Reset();
	}
}
