// Stand-in for the native solid kernel (see SolidCore.cs): plain boolean operations on the
// boundary by binary space partitioning of convex pieces. The results are correct solids but
// their faces come out in pieces (coplanar pieces are not joined again into one face).
using System;
using System.Collections.Generic;

namespace SolidCoreKernel
{
	internal static class Csg
	{
		internal const double Eps = 1e-5;

		internal sealed class CPlane
		{
			public V3 N;
			public double W;

			public CPlane( V3 n, double w ) { N = n; W = w; }

			public static CPlane FromPoints( List<KVertex> verts )
			{
				var tmp = KFace.Newell( verts ).Unit();
				return new CPlane( tmp, tmp.Dot( verts[ 0 ].P ) );
			}

			public CPlane Flipped() { return new CPlane( -N, -W ); }

			const int Coplanar = 0, Front = 1, Back = 2, Spanning = 3;

			public void Split( CPoly poly, List<CPoly> coFront, List<CPoly> coBack, List<CPoly> front, List<CPoly> back )
			{
				int polyType = 0;
				var types = new int[ poly.Verts.Count ];
				for ( int i = 0; i < poly.Verts.Count; i++ )
				{
					double t = N.Dot( poly.Verts[ i ].P ) - W;
					int type = t < -Eps ? Back : t > Eps ? Front : Coplanar;
					polyType |= type;
					types[ i ] = type;
				}
				switch ( polyType )
				{
				case Coplanar:
					( N.Dot( poly.Plane.N ) > 0 ? coFront : coBack ).Add( poly );
					break;
				case Front: front.Add( poly ); break;
				case Back: back.Add( poly ); break;
				default:
					var f = new List<KVertex>();
					var b = new List<KVertex>();
					for ( int i = 0; i < poly.Verts.Count; i++ )
					{
						int j = ( i + 1 ) % poly.Verts.Count;
						int ti = types[ i ], tj = types[ j ];
						KVertex vi = poly.Verts[ i ], vj = poly.Verts[ j ];
						if ( ti != Back ) f.Add( vi );
						if ( ti != Front ) b.Add( ti != Back ? vi.Clone() : vi );
						if ( ( ti | tj ) == Spanning )
						{
							double t = ( W - N.Dot( vi.P ) ) / N.Dot( vj.P - vi.P );
							var v = vi.Lerp( vj, t );
							f.Add( v );
							b.Add( v.Clone() );
						}
					}
					if ( f.Count >= 3 ) front.Add( new CPoly( f, poly.Sf, poly.Plane ) );
					if ( b.Count >= 3 ) back.Add( new CPoly( b, poly.Sf, poly.Plane ) );
					break;
				}
			}
		}

		internal sealed class CPoly
		{
			public List<KVertex> Verts;
			public int Sf;
			public CPlane Plane;

			public CPoly( List<KVertex> verts, int sf, CPlane plane ) { Verts = verts; Sf = sf; Plane = plane ?? CPlane.FromPoints( verts ); }

			public CPoly Clone() { return new CPoly( Verts.ConvertAll( v => v.Clone() ), Sf, Plane ); }

			public void Flip()
			{
				Verts.Reverse();
				foreach ( var v in Verts ) v.N = -v.N;
				Plane = Plane.Flipped();
			}
		}

		internal sealed class Node
		{
			CPlane plane;
			Node front, back;
			List<CPoly> polys = new List<CPoly>();

			public Node( List<CPoly> list ) { if ( list != null ) Build( list ); }

			public void Invert()
			{
				foreach ( var p in polys ) p.Flip();
				if ( plane != null ) plane = plane.Flipped();
				front?.Invert();
				back?.Invert();
				var t = front; front = back; back = t;
			}

			public List<CPoly> ClipPolygons( List<CPoly> list )
			{
				if ( plane == null ) return new List<CPoly>( list );
				var f = new List<CPoly>();
				var b = new List<CPoly>();
				foreach ( var p in list ) plane.Split( p, f, b, f, b );
				if ( front != null ) f = front.ClipPolygons( f );
				b = back != null ? back.ClipPolygons( b ) : new List<CPoly>();
				f.AddRange( b );
				return f;
			}

			public void ClipTo( Node bsp )
			{
				polys = bsp.ClipPolygons( polys );
				front?.ClipTo( bsp );
				back?.ClipTo( bsp );
			}

			public List<CPoly> AllPolygons()
			{
				var list = new List<CPoly>( polys );
				if ( front != null ) list.AddRange( front.AllPolygons() );
				if ( back != null ) list.AddRange( back.AllPolygons() );
				return list;
			}

			public void Build( List<CPoly> list )
			{
				if ( list.Count == 0 ) return;
				if ( plane == null ) plane = list[ 0 ].Plane;
				var f = new List<CPoly>();
				var b = new List<CPoly>();
				foreach ( var p in list ) plane.Split( p, polys, polys, f, b );
				if ( f.Count > 0 ) { if ( front == null ) front = new Node( null ); front.Build( f ); }
				if ( b.Count > 0 ) { if ( back == null ) back = new Node( null ); back.Build( b ); }
			}
		}

		public enum Op { Union, Intersection, Difference }

		public static List<KFace> Apply( List<KFace> lhs, List<KFace> rhs, Op op )
		{
			var a = new Node( ToPolys( lhs ) );
			var b = new Node( ToPolys( rhs ) );
			switch ( op )
			{
			case Op.Union:
				a.ClipTo( b ); b.ClipTo( a ); b.Invert(); b.ClipTo( a ); b.Invert();
				a.Build( b.AllPolygons() );
				break;
			case Op.Difference:
				a.Invert(); a.ClipTo( b ); b.ClipTo( a ); b.Invert(); b.ClipTo( a ); b.Invert();
				a.Build( b.AllPolygons() ); a.Invert();
				break;
			default:
				a.Invert(); b.ClipTo( a ); b.Invert(); a.ClipTo( b ); b.ClipTo( a );
				a.Build( b.AllPolygons() ); a.Invert();
				break;
			}
			var faces = new List<KFace>();
			foreach ( var p in a.AllPolygons() )
			{
				if ( p.Verts.Count < 3 || KFace.Newell( p.Verts ).Length < Eps * Eps ) continue;
				var f = new KFace( p.Sf );
				f.Loops.Add( p.Verts );
				faces.Add( f );
			}
			return faces;
		}

		/// <summary>Faces as convex pieces: convex faces without holes stay whole, others are triangulated.</summary>
		static List<CPoly> ToPolys( List<KFace> faces )
		{
			var list = new List<CPoly>();
			foreach ( var face in faces )
			{
				if ( face.Loops.Count == 0 || face.Loops[ 0 ].Count < 3 ) continue;
				var n = face.AreaVector();
				if ( n.Length < Eps * Eps ) continue;
				var plane = new CPlane( n.Unit(), n.Unit().Dot( face.Loops[ 0 ][ 0 ].P ) );
				if ( face.Loops.Count == 1 && IsConvex( face.Loops[ 0 ], plane.N ) )
				{
					list.Add( new CPoly( face.Loops[ 0 ].ConvertAll( v => v.Clone() ), face.Sf, plane ) );
					continue;
				}
				foreach ( var tri in Triangulator.Triangulate( face.Loops, plane.N ) )
					list.Add( new CPoly( tri, face.Sf, plane ) );
			}
			return list;
		}

		static bool IsConvex( List<KVertex> loop, V3 n )
		{
			for ( int i = 0; i < loop.Count; i++ )
			{
				V3 a = loop[ i ].P, b = loop[ ( i + 1 ) % loop.Count ].P, c = loop[ ( i + 2 ) % loop.Count ].P;
				if ( ( b - a ).Cross( c - b ).Dot( n ) < -Eps * Eps ) return false;
			}
			return true;
		}
	}
}
