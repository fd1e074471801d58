using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections {
    using System;

    /// <summary>
    /// Defines size, enumerators, and synchronization methods for all nongeneric
    /// collections.
    /// </summary>
    public interface ISceneGraphList : ISceneGraphCollection {
	    /// <summary>
	    /// If true, Add, Insert and the removal members cannot change the count, though the indexer
	    /// may still set items.
	    /// </summary>
	    bool IsFixedSize { get; }
	    bool IsReadOnly { get; }

		ISceneGraph this[Int32 index] {
			get;
			set;
		}

		Int32 Add(ISceneGraph value);
    	void Clear();
    	bool Contains(ISceneGraph value);
    	Int32 IndexOf(ISceneGraph value);
    	void Insert(Int32 index, ISceneGraph value);
    	void Remove(ISceneGraph value);
		void RemoveAt(Int32 index);
	}
}
