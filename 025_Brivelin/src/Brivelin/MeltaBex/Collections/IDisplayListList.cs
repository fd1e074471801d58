/*
 * Builds on IDisplayListCollection with indexed get and set, Add, Insert, Remove, RemoveAt, Clear,
 * Contains and IndexOf for IDisplayList items. IsFixedSize and IsReadOnly tell callers beforehand
 * which of these mutators an implementation accepts.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections {
    using System;

    /// <summary>
    /// Defines size, enumerators, and synchronization methods for all nongeneric
    /// collections.
    /// </summary>
    public interface IDisplayListList : IDisplayListCollection {
	    bool IsFixedSize { get; }
	    bool IsReadOnly { get; }
	
	    IDisplayList this[Int32 index] { get; set; }
	
	    Int32 Add(IDisplayList value);
	    void Clear();
	    bool Contains(IDisplayList value);
	    Int32 IndexOf(IDisplayList value);
	    void Insert(Int32 index, IDisplayList value);
	    void Remove(IDisplayList value);
		void RemoveAt(Int32 index);
	}
}
