/*
 * Builds on IColoredLine3Collection with indexed get and set, Add, Insert, Remove, RemoveAt, Clear
 * and search. The IsFixedSize and IsReadOnly flags let a caller learn which of these mutators an
 * implementation accepts.
 */
namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Public;
	using System;
	using System.Security.Permissions;

    public interface IColoredLine3List : IColoredLine3Collection {
	    bool IsFixedSize { get; }
	    bool IsReadOnly { get; }
	
	    ColoredLine3 this[Int32 index] { get; set; }
	
	    Int32 Add(ColoredLine3 value);
	    void Clear();
	    bool Contains(ColoredLine3 value);
	    Int32 IndexOf(ColoredLine3 value);
	    void Insert(Int32 index, ColoredLine3 value);
	    void Remove(ColoredLine3 value);
	    void RemoveAt(Int32 index);
    }
}
