using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections {
    using System;

    /// <summary>
    /// Defines size, enumerators, and synchronization methods for all nongeneric
    /// collections.
    /// </summary>
    public interface IRendererList : IRendererCollection {
	    /// <summary>
	    /// If true, Add, Insert and the removal members cannot change the count, though the indexer
	    /// may still set items.
	    /// </summary>
	    bool IsFixedSize { get; }
	    bool IsReadOnly { get; }

		IRenderer this[Int32 index] {
			get;
			set;
		}

		Int32 Add(IRenderer value);
    	void Clear();
    	bool Contains(IRenderer value);
    	Int32 IndexOf(IRenderer value);
    	void Insert(Int32 index, IRenderer value);
    	void Remove(IRenderer value);
		void RemoveAt(Int32 index);
	}
}
