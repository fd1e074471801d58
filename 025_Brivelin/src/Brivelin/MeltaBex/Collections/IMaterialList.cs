using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections {
    using System;

    /// <summary>
    /// Defines size, enumerators, and synchronization methods for all nongeneric
    /// collections.
    /// </summary>
    public interface IMaterialList : IMaterialCollection {
	    /// <summary>
	    /// If true, Add, Insert and the removal members cannot change the count, though the indexer
	    /// may still set items.
	    /// </summary>
	    bool IsFixedSize { get; }
	    bool IsReadOnly { get; }

		IMaterial this[Int32 index] {
			get;
			set;
		}

		Int32 Add(IMaterial value);
    	void Clear();
    	bool Contains(IMaterial value);
    	Int32 IndexOf(IMaterial value);
    	void Insert(Int32 index, IMaterial value);
    	void Remove(IMaterial value);
		void RemoveAt(Int32 index);
	}
}
