using System;
using System.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

/// <summary>
/// Non-generic IComparer that hands Vector3 ordering to the core; passing anything other than a
/// Vector3 throws InvalidCastException at the casts.
/// </summary>
public sealed class VectorComparer : IComparer {
	public int Compare(Object x, Object y) {
		return SolidCore.CompareVectors((Vector3)x, (Vector3)y);
	}
}

namespace Brivelin.CyOpenSolid {
	
	/// <summary>
	/// A vertex with its position, texture coordinates and normal.
	/// </summary>
	public class Vertex {
		public double x;
		public double y;
		public double z;
		public double u;
		public double v;
		public double nx;
		public double ny;
		public double nz;
	}
	
	/// <summary>
	/// A loop of vertices.
	/// </summary>
	public class Loop {
		public Vertex[] vertices;
		/// <summary>
		/// Count of vertices actually in use; it is kept apart from the array and is not checked
		/// against its length.
		/// </summary>
		public int vertexCount;
	}

	/// <summary>
	/// A face made of loops, with its surface index.
	/// </summary>
	public class Face {
		public Loop[] loops;
		public int loopCount;
		/// <summary>
		/// Shell or surface index of the face, in the same sense as the Sf parameters of Adapter.
		/// </summary>
		public int SurfaceNb;
	}

} // Namespace
