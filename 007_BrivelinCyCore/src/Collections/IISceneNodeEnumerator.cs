/*
 * Typed cursor over ISceneNode items, driven by MoveNext and Reset, with Current yielding
 * ISceneNode rather than object.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IISceneNodeEnumerator.
	/// </summary>
	public interface IISceneNodeEnumerator
	{
		ISceneNode Current { get; }
		bool MoveNext();
		void Reset();
	}
}
