/*
 * Contract for a counted collection of ColoredLine3 values that can copy them into a typed array
 * at an offset and return a typed enumerator.
 */
namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Public;
	using System;
	using System.Security.Permissions;

    public interface IColoredLine3Collection {
	    Int32 Count { get; }
    	bool IsSynchronized { get; }
    	object SyncRoot { get; }

    	void CopyTo(ColoredLine3[] array, Int32 arrayIndex);

    	IColoredLine3Enumerator GetEnumerator();
    }
}
