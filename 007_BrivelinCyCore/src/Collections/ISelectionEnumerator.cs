#region Using directives

using Brivelin.CyCore.Collections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ISelectionEnumerator.
	/// </summary>
	public interface ISelectionEnumerator
	{
		Selection Current { get; }
		bool MoveNext();
		void Reset();
	}
}
