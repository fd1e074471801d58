/*
 * Enumerator shape for IView items, with MoveNext to advance, Reset to rewind and Current typed to
 * IView.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IIViewEnumerator.
	/// </summary>
	public interface IIViewEnumerator
	{
		IView Current { get; }
		bool MoveNext();
		void Reset();
	}
}
