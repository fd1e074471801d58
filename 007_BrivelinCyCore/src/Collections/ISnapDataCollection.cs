#region Using directives


#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// ISnapDataCollection defines size, enumerators, and synchronization
	/// methods for a collection of snap data.
	/// </summary>
	public interface ISnapDataCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		/// <summary>
		/// Needs room for Count snap entries from arrayIndex onward.
		/// </summary>
		void CopyTo(SnapData[] array, int arrayIndex);
		ISnapDataEnumerator GetEnumerator();
	}
}
