/*
 * Declares an ITexture collection contract: a count, locking members, a typed enumerator and
 * copying into an array.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections
{
	public interface ITextureCollection
	{
		int Count { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		ITextureEnumerator GetEnumerator();
		void CopyTo(ITexture[] array, int arrayIndex);
	}
}
