using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections {
    using System;

    /// <summary>
    /// Defines size, enumerators, and synchronization methods for all nongeneric
    /// collections.
    /// </summary>
    public interface ISceneNodeList : ISceneNodeCollection {
	    /// <summary>
	    /// If true, Add, Insert and the removal members cannot change the count, though the indexer
	    /// may still set items.
	    /// </summary>
	    bool IsFixedSize { get; }
	    bool IsReadOnly { get; }

		ISceneNode this[Int32 index] {
			get;
			set;
		}

		Int32 Add(ISceneNode value);
    	void Clear();
    	bool Contains(ISceneNode value);
    	Int32 IndexOf(ISceneNode value);
    	void Insert(Int32 index, ISceneNode value);
    	void Remove(ISceneNode value);
		void RemoveAt(Int32 index);
	}
}
