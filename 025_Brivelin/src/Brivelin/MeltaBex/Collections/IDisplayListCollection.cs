/*
 * Contract for a counted collection of IDisplayList items that exposes a synchronization object,
 * copies the items into a typed array from a given offset, and returns a typed enumerator.
 */
namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Collections;
	using Brivelin.MeltaBex.Public;
	using Brivelin.PrilaZo;
	using System;
	using System.Security.Permissions;

    public interface IDisplayListCollection {
	    Int32 Count { get; }
	    bool IsSynchronized { get; }
	    object SyncRoot { get; }

	    void CopyTo(IDisplayList[] array, Int32 arrayIndex);

    	IDisplayListEnumerator GetEnumerator();
    }
}
