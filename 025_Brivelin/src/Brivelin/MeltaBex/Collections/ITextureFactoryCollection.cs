/*
 * Declares an ITextureFactory collection contract: a count, locking members, a typed enumerator
 * and copying into an array from arrayIndex.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections
{
	public interface ITextureFactoryCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		ITextureFactoryEnumerator GetEnumerator();
		void CopyTo(ITextureFactory[] array, int arrayIndex);
	}
}
