/*
 * List contract for SectionBox items on top of ISectionBoxCollection, offering indexed get and set
 * plus Add, Clear, Contains, IndexOf, Insert, Remove and RemoveAt.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Sections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface ISectionBoxList : ISectionBoxCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		SectionBox this[int index] { get; set; }
		int Add(SectionBox value);
		void Clear();
		bool Contains(SectionBox value);
		int IndexOf(SectionBox value);
		void Insert(int index, SectionBox value);
		void Remove(SectionBox value);
		void RemoveAt(int index);
	}
}
