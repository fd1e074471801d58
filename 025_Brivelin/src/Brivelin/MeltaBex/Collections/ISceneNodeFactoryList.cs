/*
 * Builds on ISceneNodeFactoryCollection with indexed get and set, Add, Insert, Remove, RemoveAt,
 * Clear, Contains and IndexOf for ISceneNodeFactory items. IsFixedSize and IsReadOnly let a caller
 * check beforehand whether the mutating members are usable.
 */
namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Public;
    using System;

    /// <summary>
    /// Defines size, enumerators, and synchronization methods for all nongeneric
    /// collections.
    /// </summary>
    public interface ISceneNodeFactoryList : ISceneNodeFactoryCollection {
	    bool IsFixedSize { get; }
	    bool IsReadOnly { get; }

		ISceneNodeFactory this[Int32 index] {
			get;
			set;
		}

		Int32 Add(ISceneNodeFactory value);
		void Clear();
		bool Contains(ISceneNodeFactory value);
		Int32 IndexOf(ISceneNodeFactory value);
		void Insert(Int32 index, ISceneNodeFactory value);
		void Remove(ISceneNodeFactory value);
		void RemoveAt(Int32 index);
	}
}
