// STAND-IN: the native solid kernel that Brivelin.CyOpenSolid's Adapter calls through int* handles
// is not in the repository and no registry serves it. This is a small managed kernel with the
// called members only. A handle points at a solid held as outward planar faces (see
// Kernel/Body.cs): primitives are built as faces, transforms move them, and the geometry is read
// back face by face, loop by loop, vertex by vertex in the core's order (loops turned round,
// normals pointing inward), which Adapter.GetGeometry turns into its Face/Loop/Vertex lists.
// Booleans are plain: binary space partitioning of convex pieces (Kernel/Csg.cs); the results
// are correct solids, but their faces come back in pieces, not joined into whole faces. Merge
// only puts the faces of both solids together. Split is an intersection with the half space.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using SolidCoreKernel;

public static unsafe class SolidCore
{
	static Body Get( int* handle )
	{
		if ( handle == null ) throw new ArgumentNullException( "handle" );
		var body = GCHandle.FromIntPtr( (IntPtr)handle ).Target as Body;
		if ( body == null ) throw new ArgumentException( "not a solid handle" );
		return body;
	}

	static int* New( Body body )
	{
		return (int*)GCHandle.ToIntPtr( GCHandle.Alloc( body ) ).ToPointer();
	}

	static V3 P( Vector3 v ) { return new V3( v.x, v.y, v.z ); }

	static List<V3> Points( Poly3 poly )
	{
		var list = new List<V3>();
		for ( int i = 0; i < poly.Points.Count; i++ ) list.Add( P( poly.Points[ i ] ) );
		// A closing point repeating the first one is dropped.
		if ( list.Count > 1 && ( list[ 0 ] - list[ list.Count - 1 ] ).Length < 1e-12 ) list.RemoveAt( list.Count - 1 );
		return list;
	}

	public static int* Solid() { return New( new Body() ); }

	public static int* Copy( int* solid ) { return New( Get( solid ).Clone() ); }

	public static void Clear( int* solid ) { Get( solid ).Faces.Clear(); }

	public static void Dispose( int* solid )
	{
		Get( solid );
		GCHandle.FromIntPtr( (IntPtr)solid ).Free();
	}

	public static void* Alloc( uint byteSize ) { return Marshal.AllocHGlobal( (IntPtr)byteSize ).ToPointer(); }

	public static void Free( void* block ) { Marshal.FreeHGlobal( (IntPtr)block ); }

	public static void Box( int* solid, double hx, double hy, double hz, int topSf, int bottomSf, int lateralSf )
	{
		Get( solid ).Faces = Primitives.Box( hx, hy, hz, topSf, bottomSf, lateralSf );
	}

	public static void Sphere( int* solid, double radius, int verticalSegments, int horizontalSegments, int sf )
	{
		Get( solid ).Faces = Primitives.Sphere( radius, verticalSegments, horizontalSegments, sf );
	}

	public static void Cylinder( int* solid, double radius, double height, int segments, int topSf, int bottomSf, int lateralSf )
	{
		Get( solid ).Faces = Primitives.Frustum( radius, radius, height, segments, topSf, bottomSf, lateralSf );
	}

	public static void Frustrum( int* solid, double bottomRadius, double topRadius, double height, int segments, int topSf, int bottomSf, int lateralSf )
	{
		Get( solid ).Faces = Primitives.Frustum( bottomRadius, topRadius, height, segments, topSf, bottomSf, lateralSf );
	}

	public static void Torus( int* solid, double radius1, double radius2, int segments1, int segments2, int sf )
	{
		Get( solid ).Faces = Primitives.Torus( radius1, radius2, segments1, segments2, sf );
	}

	public static void SweepSimple( int* solid, Poly3 basePolygon, Vector3 sweepVector, int topSf, int bottomSf, int lateralSf )
	{
		Get( solid ).Faces = Primitives.Sweep( new List<List<V3>> { Points( basePolygon ) }, P( sweepVector ), topSf, bottomSf, lateralSf );
	}

	public static void SweepComplex( int* solid, Poly3Ex basePolygon, Vector3 sweepVector, int topSf, int bottomSf, int lateralSf )
	{
		var loops = new List<List<V3>>();
		for ( int i = 0; i < basePolygon.Contours.Count; i++ ) loops.Add( Points( basePolygon.Contours[ i ] ) );
		Get( solid ).Faces = Primitives.Sweep( loops, P( sweepVector ), topSf, bottomSf, lateralSf );
	}

	public static void Construct( int* solid, Poly3List polygons, int* areaSfs )
	{
		var body = Get( solid );
		body.Faces.Clear();
		for ( int i = 0; i < polygons.Count; i++ )
		{
			var pts = Points( polygons[ i ] );
			if ( pts.Count >= 3 ) body.Faces.Add( KFace.Flat( areaSfs[ i ], new List<List<V3>> { pts } ) );
		}
	}

	public static void Construct( int* solid, Poly3List polygons, int areaSf )
	{
		var sfs = new int[ polygons.Count ];
		for ( int i = 0; i < sfs.Length; i++ ) sfs[ i ] = areaSf;
		fixed ( int* p = sfs ) Construct( solid, polygons, sfs.Length > 0 ? p : null );
	}

	public static void ConstructEx( int* solid, VertexPoly3List polygons, int* areaSfs )
	{
		var body = Get( solid );
		body.Faces.Clear();
		for ( int i = 0; i < polygons.Count; i++ )
		{
			var loop = new List<KVertex>();
			foreach ( Vertex3 v in polygons[ i ].Points )
				loop.Add( new KVertex( P( v.Position ), v.TextureCoordinate.x, v.TextureCoordinate.y, P( v.Normal ) ) );
			if ( loop.Count > 1 && ( loop[ 0 ].P - loop[ loop.Count - 1 ].P ).Length < 1e-12 ) loop.RemoveAt( loop.Count - 1 );
			if ( loop.Count < 3 ) continue;
			var face = new KFace( areaSfs[ i ] );
			face.Loops.Add( loop );
			body.Faces.Add( face );
		}
	}

	public static void ConstructEx( int* solid, VertexPoly3List polygons, int areaSf )
	{
		var sfs = new int[ polygons.Count ];
		for ( int i = 0; i < sfs.Length; i++ ) sfs[ i ] = areaSf;
		fixed ( int* p = sfs ) ConstructEx( solid, polygons, sfs.Length > 0 ? p : null );
	}

	public static void Union( int* solid1, int* solid2 )
	{
		var a = Get( solid1 );
		a.Faces = Csg.Apply( a.Faces, Get( solid2 ).Faces, Csg.Op.Union );
	}

	public static void Intersection( int* solid1, int* solid2 )
	{
		var a = Get( solid1 );
		a.Faces = Csg.Apply( a.Faces, Get( solid2 ).Faces, Csg.Op.Intersection );
	}

	public static void Difference( int* solid1, int* solid2 )
	{
		var a = Get( solid1 );
		a.Faces = Csg.Apply( a.Faces, Get( solid2 ).Faces, Csg.Op.Difference );
	}

	public static void Merge( int* solid1, int* solid2 )
	{
		Get( solid1 ).Faces.AddRange( Get( solid2 ).Clone().Faces );
	}

	/// <summary>Splits by the plane A x + B y + C z + D = 0; on-plane parts go above.</summary>
	public static void Split( int* solid, Plane plane, int* solidAbove, int* solidBelow, int sectionSf )
	{
		var body = Get( solid );
		var above = Get( solidAbove );
		var below = Get( solidBelow );
		if ( body.Faces.Count == 0 ) { above.Faces.Clear(); below.Faces.Clear(); return; }
		V3 min, max;
		body.GetBounds( out min, out max );
		var n = new V3( plane.A, plane.B, plane.C );
		var upper = Csg.Apply( body.Faces, Primitives.HalfSpace( n, plane.D, min, max, sectionSf ), Csg.Op.Intersection );
		var lower = Csg.Apply( body.Faces, Primitives.HalfSpace( -n, -plane.D, min, max, sectionSf ), Csg.Op.Intersection );
		above.Faces = upper;
		below.Faces = lower;
	}

	/// <summary>Rotation in degrees about the x, then the y, then the z axis through the origin.</summary>
	public static void Rotate( int* solid, double rotationX, double rotationY, double rotationZ )
	{
		double a = rotationX * Math.PI / 180, b = rotationY * Math.PI / 180, c = rotationZ * Math.PI / 180;
		double[] rx = { 1, 0, 0, 0, Math.Cos( a ), Math.Sin( a ), 0, -Math.Sin( a ), Math.Cos( a ) };
		double[] ry = { Math.Cos( b ), 0, -Math.Sin( b ), 0, 1, 0, Math.Sin( b ), 0, Math.Cos( b ) };
		double[] rz = { Math.Cos( c ), Math.Sin( c ), 0, -Math.Sin( c ), Math.Cos( c ), 0, 0, 0, 1 };
		double[] m = Mul( Mul( rx, ry ), rz );
		Get( solid ).Transform( new[] { m[ 0 ], m[ 1 ], m[ 2 ], m[ 3 ], m[ 4 ], m[ 5 ], m[ 6 ], m[ 7 ], m[ 8 ], 0, 0, 0 } );
	}

	static double[] Mul( double[] l, double[] r )
	{
		var m = new double[ 9 ];
		for ( int i = 0; i < 3; i++ )
			for ( int j = 0; j < 3; j++ )
				m[ i * 3 + j ] = l[ i * 3 ] * r[ j ] + l[ i * 3 + 1 ] * r[ 3 + j ] + l[ i * 3 + 2 ] * r[ 6 + j ];
		return m;
	}

	public static void Scale( int* solid, double factor )
	{
		Get( solid ).Transform( new double[] { factor, 0, 0, 0, factor, 0, 0, 0, factor, 0, 0, 0 } );
	}

	public static void Translate( int* solid, double dx, double dy, double dz )
	{
		Get( solid ).Transform( new double[] { 1, 0, 0, 0, 1, 0, 0, 0, 1, dx, dy, dz } );
	}

	/// <summary>Affine map of 12 numbers, row-vector style: 3x3 rows, then the translation.</summary>
	public static void Transform( int* solid, double* matrix )
	{
		var m = new double[ 12 ];
		for ( int i = 0; i < 12; i++ ) m[ i ] = matrix[ i ];
		Get( solid ).Transform( m );
	}

	public static void Revert( int* solid ) { Get( solid ).Revert(); }

	public static double Volume( int* solid ) { return Get( solid ).Volume(); }

	public static double Area( int* solid ) { return Get( solid ).Area(); }

	public static void CenterOfMass( int* solid, double* xyz )
	{
		V3 c = Get( solid ).CenterOfMass();
		xyz[ 0 ] = c.X;
		xyz[ 1 ] = c.Y;
		xyz[ 2 ] = c.Z;
	}

	public static bool IsEmpty( int* solid ) { return Get( solid ).Faces.Count == 0; }

	/// <summary>True when the solid's data is sound (every face a loop of three or more finite vertices).</summary>
	public static bool IntegrityTest( int* solid ) { return Get( solid ).IsSound(); }

	public static void SetSurfaceNb( int* solid, int surfaceNb )
	{
		foreach ( var f in Get( solid ).Faces ) f.Sf = surfaceNb;
	}

	public static int FaceCount( int* solid ) { return Get( solid ).Faces.Count; }

	public static int FaceSurfaceNb( int* solid, int face ) { return Get( solid ).Faces[ face ].Sf; }

	public static int FaceLoopCount( int* solid, int face ) { return Get( solid ).Faces[ face ].Loops.Count; }

	public static int LoopVertexCount( int* solid, int face, int loop ) { return Get( solid ).Faces[ face ].Loops[ loop ].Count; }

	/// <summary>
	/// Writes x, y, z, u, v, nx, ny, nz of a loop vertex in the core's order: loops run the other
	/// way round (clockwise seen from outside) and normals point inward.
	/// </summary>
	public static void LoopVertex( int* solid, int face, int loop, int index, double* data )
	{
		var l = Get( solid ).Faces[ face ].Loops[ loop ];
		var v = l[ l.Count - 1 - index ];
		data[ 0 ] = v.P.X; data[ 1 ] = v.P.Y; data[ 2 ] = v.P.Z;
		data[ 3 ] = v.U; data[ 4 ] = v.V;
		data[ 5 ] = -v.N.X; data[ 6 ] = -v.N.Y; data[ 7 ] = -v.N.Z;
	}

	/// <summary>Orders vectors by x, then y, then z.</summary>
	public static int CompareVectors( Vector3 a, Vector3 b )
	{
		int c = a.x.CompareTo( b.x );
		if ( c == 0 ) c = a.y.CompareTo( b.y );
		if ( c == 0 ) c = a.z.CompareTo( b.z );
		return c;
	}
}
