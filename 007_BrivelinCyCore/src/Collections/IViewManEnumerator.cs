/*
 * Typed enumerator over ViewMan items; MoveNext advances, Reset rewinds and Current returns a
 * ViewMan.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IViewManEnumerator.
	/// </summary>
	public interface IViewManEnumerator
	{
		ViewMan Current { get; }
		bool MoveNext();
		void Reset();
	}
}
