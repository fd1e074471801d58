/*
 * Extends the ITexture collection with an indexer, IsFixedSize and IsReadOnly flags, and add,
 * insert, search and remove members; Add returns an int.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections
{
	public interface ITextureList : ITextureCollection
	{
		ITexture this[int index] { get; set; }
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		int Add(ITexture value);
		void Clear();
		bool Contains(ITexture value);
		int IndexOf(ITexture value);
		void Insert(int index, ITexture value);
		void Remove(ITexture value);
		void RemoveAt(int index);
	}
}
