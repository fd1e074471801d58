/*
 * Typed collection contract for ISceneNode items, exposing a count, synchronization members,
 * copying into an ISceneNode array and an IISceneNodeEnumerator for iteration.
 */
#region Using directives
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
#endregion //Using directives

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Summary description for IISceneNodeCollection.
	/// </summary>
	public interface IISceneNodeCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		void CopyTo(ISceneNode[] array, int arrayIndex);
		IISceneNodeEnumerator GetEnumerator();
	}
}
