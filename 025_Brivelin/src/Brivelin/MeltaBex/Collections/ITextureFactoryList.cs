/*
 * Extends the ITextureFactory collection with an indexer, IsFixedSize and IsReadOnly flags, and
 * add, insert, search and remove members; Add returns an int, and Insert and RemoveAt work by
 * position.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections
{
	public interface ITextureFactoryList : ITextureFactoryCollection
	{
		ITextureFactory this[int index] { get; set; }
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		int Add(ITextureFactory value);
		void Clear();
		bool Contains(ITextureFactory value);
		int IndexOf(ITextureFactory value);
		void Insert(int index, ITextureFactory value);
		void Remove(ITextureFactory value);
		void RemoveAt(int index);
	}
}
