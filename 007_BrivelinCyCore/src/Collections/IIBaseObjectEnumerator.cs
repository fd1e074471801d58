#region Using directives

using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IIBaseObjectEnumerator.
	/// </summary>
	public interface IIBaseObjectEnumerator
	{
		IBaseObject Current { get; }
		bool MoveNext();
		void Reset();
	}
}
