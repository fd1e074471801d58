/*
 * Contract for a counted collection of Measurement3D values with typed array copy-out and a typed
 * enumerator.
 */
namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Public;
	using System;
	using System.Security.Permissions;

    public interface IMeasurement3DCollection {
	    Int32 Count { get; }
    	bool IsSynchronized { get; }

    	object SyncRoot { get; }

    	void CopyTo(Measurement3D[] array, Int32 arrayIndex);

    	IMeasurement3DEnumerator GetEnumerator();
    }
}
