/*
 * List contract for ToolsData items on IToolsDataCollection, adding indexed access, Add, Clear,
 * Contains, IndexOf, Insert, Remove and RemoveAt.
 */
#region Using directives


#endregion //Using directives


namespace Brivelin.CyCore.PlugIn
{
	public interface IToolsDataList : IToolsDataCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		ToolsData this[int index] { get; set; }
		int Add(ToolsData value);
		void Clear();
		bool Contains(ToolsData value);
		int IndexOf(ToolsData value);
		void Insert(int index, ToolsData value);
		void Remove(ToolsData value);
		void RemoveAt(int index);
	}
}
