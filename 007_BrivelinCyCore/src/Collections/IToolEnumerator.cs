/*
 * Typed enumerator over Tool items; MoveNext advances, Reset rewinds and Current returns a Tool.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IToolEnumerator.
	/// </summary>
	public interface IToolEnumerator
	{
		Tool Current { get; }
		bool MoveNext();
		void Reset();
	}
}
