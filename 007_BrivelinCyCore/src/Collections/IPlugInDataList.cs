/*
 * Editable list contract for PlugInData items extending IPlugInDataCollection with indexed access,
 * adding, inserting, searching and removal by value or by position, all typed to PlugInData.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.PlugIn;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IPlugInDataList : IPlugInDataCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		PlugInData this[int index] { get; set; }
		int Add(PlugInData value);
		void Clear();
		bool Contains(PlugInData value);
		int IndexOf(PlugInData value);
		void Insert(int index, PlugInData value);
		void Remove(PlugInData value);
		void RemoveAt(int index);
	}
}
