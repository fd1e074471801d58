/*
 * Declares a Text3D collection contract: a count, locking members, a typed enumerator and copying
 * into an array.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections
{
	public interface IText3DCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		IText3DEnumerator GetEnumerator();
		void CopyTo(Text3D[] array, int arrayIndex);
	}
}
