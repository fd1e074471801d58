/*
 * Builds on IMaterialFactoryCollection with indexed get and set, Add, Insert, Remove, RemoveAt,
 * Clear, Contains and IndexOf for IMaterialFactory items. IsFixedSize and IsReadOnly let a caller
 * check beforehand whether the mutating members are usable.
 */
namespace Brivelin.MeltaBex.Collections {
    using System;
	using Brivelin.MeltaBex.Public;

    /// <summary>
    /// Defines size, enumerators, and synchronization methods for all nongeneric
    /// collections.
    /// </summary>
    public interface IMaterialFactoryList : IMaterialFactoryCollection {
	    bool IsFixedSize { get; }
	    bool IsReadOnly { get; }

		IMaterialFactory this[Int32 index] {
			get;
			set;
		}

		Int32 Add(IMaterialFactory value);
		void Clear();
		bool Contains(IMaterialFactory value);
		Int32 IndexOf(IMaterialFactory value);
		void Insert(Int32 index, IMaterialFactory value);
		void Remove(IMaterialFactory value);
		void RemoveAt(Int32 index);
	}
}
