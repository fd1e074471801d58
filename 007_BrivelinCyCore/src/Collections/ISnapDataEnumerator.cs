#region Using directives


#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ISnapDataEnumerator.
	/// </summary>
	public interface ISnapDataEnumerator
	{
		SnapData Current { get; }
		bool MoveNext();
		void Reset();
	}
}
