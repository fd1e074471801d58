/*
 * Collection contract for SectionBox items: Count, IsSynchronized and SyncRoot, CopyTo into a
 * SectionBox array, and an ISectionBoxEnumerator for iteration.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Sections;

#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ISectionBoxCollection.
	/// </summary>
	public interface ISectionBoxCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(SectionBox[] array, int arrayIndex);
		ISectionBoxEnumerator GetEnumerator();
	}
}
