/*
 * Typed enumerator over SectionBox items; MoveNext advances, Reset rewinds, and Current returns a
 * SectionBox.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Sections;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for ISectionBoxEnumerator.
	/// </summary>
	public interface ISectionBoxEnumerator
	{
		SectionBox Current { get; }
		bool MoveNext();
		void Reset();
	}
}
