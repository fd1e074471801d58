/*
 * Typed enumerator over IViewMap items; MoveNext advances, Reset rewinds, and Current returns an
 * IViewMap.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IIViewMapEnumerator.
	/// </summary>
	public interface IIViewMapEnumerator
	{
		IViewMap Current { get; }
		bool MoveNext();
		void Reset();
	}
}
