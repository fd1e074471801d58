/*
 * Builds on IRendererFactoryCollection with indexed get and set, Add, Insert, Remove, RemoveAt,
 * Clear, Contains and IndexOf for IRendererFactory items. IsFixedSize and IsReadOnly let callers
 * find out, before they mutate, whether an implementation accepts these changes.
 */
namespace Brivelin.MeltaBex.Collections {
    using System;
	using Brivelin.MeltaBex.Public;

    /// <summary>
    /// Defines size, enumerators, and synchronization methods for all nongeneric
    /// collections.
    /// </summary>
    public interface IRendererFactoryList : IRendererFactoryCollection {
	    bool IsFixedSize { get; }
	    bool IsReadOnly { get; }

		IRendererFactory this[Int32 index] {
			get;
			set;
		}

		Int32 Add(IRendererFactory value);
    	void Clear();
    	bool Contains(IRendererFactory value);
    	Int32 IndexOf(IRendererFactory value);
    	void Insert(Int32 index, IRendererFactory value);
    	void Remove(IRendererFactory value);
		void RemoveAt(Int32 index);
	}
}
