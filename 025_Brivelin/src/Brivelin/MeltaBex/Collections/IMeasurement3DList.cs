/*
 * Builds on IMeasurement3DCollection with indexed get and set, insertion, removal, Clear and
 * search over Measurement3D values. IsFixedSize and IsReadOnly report which mutators an
 * implementation allows.
 */
namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Public;
	using System;
	using System.Security.Permissions;

    public interface IMeasurement3DList : IMeasurement3DCollection {
	    bool IsFixedSize { get; }
	    bool IsReadOnly { get; }
	
	    Measurement3D this[Int32 index] { get; set; }
	
	    Int32 Add(Measurement3D value);
	    void Clear();
	    bool Contains(Measurement3D value);
	    Int32 IndexOf(Measurement3D value);
	    void Insert(Int32 index, Measurement3D value);
	    void Remove(Measurement3D value);
	    void RemoveAt(Int32 index);
	}
}
