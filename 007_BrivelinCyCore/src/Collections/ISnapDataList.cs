/*
 * List contract for SnapData items extending ISnapDataCollection with an indexer, Add, Clear,
 * Contains, IndexOf, Insert, Remove and RemoveAt, each typed to SnapData.
 */
#region Using directives


#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ISnapDataList.
	/// </summary>
	public interface ISnapDataList : ISnapDataCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		SnapData this[int index] { get; set; }
		int Add(SnapData value);
		void Clear();
		bool Contains(SnapData value);
		int IndexOf(SnapData value);
		void Insert(int index, SnapData value);
		void Remove(SnapData value);
		void RemoveAt(int index);
	}
}
