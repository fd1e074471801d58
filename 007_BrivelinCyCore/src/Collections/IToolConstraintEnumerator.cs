/*
 * Typed enumerator over ToolConstraint items: MoveNext advances, Reset rewinds, and Current
 * returns the item as a ToolConstraint.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IToolConstraintEnumerator.
	/// </summary>
	public interface IToolConstraintEnumerator
	{
		ToolConstraint Current { get; }
		bool MoveNext();
		void Reset();
	}
}
