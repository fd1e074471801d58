/*
 * Extends the Text3D collection with an indexer, IsFixedSize and IsReadOnly flags, and add,
 * insert, search and remove members; Add returns an int.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections
{
	public interface IText3DList : IText3DCollection
	{
		Text3D this[int index] { get; set; }
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		int Add(Text3D value);
		void Clear();
		bool Contains(Text3D value);
		int IndexOf(Text3D value);
		void Insert(int index, Text3D value);
		void Remove(Text3D value);
		void RemoveAt(int index);
	}
}
