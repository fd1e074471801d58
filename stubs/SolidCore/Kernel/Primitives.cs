// Stand-in for the native solid kernel (see SolidCore.cs): the primitives as outward planar
// faces (box, frustum and cylinder, sphere, torus, sweep, construction from polygons).
using System;
using System.Collections.Generic;

namespace SolidCoreKernel
{
	internal static class Primitives
	{
		/// <summary>Box from the origin to its diagonal (dx, dy, dz): the callers pass the full size and
		/// centre it themselves with a translation.</summary>
		public static List<KFace> Box( double dx, double dy, double dz, int topSf, int bottomSf, int lateralSf )
		{
			var bottom = new List<V3> { new V3( 0, 0, 0 ), new V3( dx, 0, 0 ), new V3( dx, dy, 0 ), new V3( 0, dy, 0 ) };
			return Sweep( new List<List<V3>> { bottom }, new V3( 0, 0, dz ), topSf, bottomSf, lateralSf );
		}

		/// <summary>Frustum (cylinder when both radii are equal) on the Z axis from z = 0 to z = height.</summary>
		public static List<KFace> Frustum( double rb, double rt, double h, int seg, int topSf, int bottomSf, int lateralSf )
		{
			if ( seg < 3 ) seg = 3;
			var faces = new List<KFace>();
			var bot = new List<V3>();
			var top = new List<V3>();
			for ( int i = 0; i < seg; i++ )
			{
				double a = 2 * Math.PI * i / seg;
				bot.Add( new V3( rb * Math.Cos( a ), rb * Math.Sin( a ), 0 ) );
				top.Add( new V3( rt * Math.Cos( a ), rt * Math.Sin( a ), h ) );
			}
			if ( rt > 0 ) faces.Add( KFace.Flat( topSf, new List<List<V3>> { top } ) );
			if ( rb > 0 )
			{
				var b = new List<V3>( bot );
				b.Reverse();
				faces.Add( KFace.Flat( bottomSf, new List<List<V3>> { b } ) );
			}
			double slope = h != 0 ? ( rb - rt ) / h : 0;
			for ( int i = 0; i < seg; i++ )
			{
				int j = ( i + 1 ) % seg;
				var loop = new List<KVertex>();
				Func<V3, double, KVertex> vx = ( p, a ) => new KVertex( p, a * ( rb + rt ) / 2, p.Z, new V3( Math.Cos( a ), Math.Sin( a ), slope ).Unit() );
				double ai = 2 * Math.PI * i / seg, aj = 2 * Math.PI * j / seg;
				if ( j == 0 ) aj = 2 * Math.PI;
				if ( rb > 0 ) { loop.Add( vx( bot[ i ], ai ) ); loop.Add( vx( bot[ j ], aj ) ); }
				else loop.Add( vx( bot[ i ], ai ) );
				if ( rt > 0 ) { loop.Add( vx( top[ j ], aj ) ); loop.Add( vx( top[ i ], ai ) ); }
				else loop.Add( vx( top[ i ], ai ) );
				if ( loop.Count < 3 ) continue;
				var f = new KFace( lateralSf );
				f.Loops.Add( loop );
				faces.Add( f );
			}
			return faces;
		}

		/// <summary>Sphere on the origin: vSeg rings from pole to pole, hSeg sectors around Z.</summary>
		public static List<KFace> Sphere( double r, int vSeg, int hSeg, int sf )
		{
			if ( vSeg < 2 ) vSeg = 2;
			if ( hSeg < 3 ) hSeg = 3;
			Func<int, int, KVertex> at = ( i, j ) =>
			{
				double t = Math.PI * i / vSeg, p = 2 * Math.PI * j / hSeg;
				var n = new V3( Math.Sin( t ) * Math.Cos( p ), Math.Sin( t ) * Math.Sin( p ), Math.Cos( t ) );
				return new KVertex( n * r, (double)j / hSeg, (double)i / vSeg, n );
			};
			var faces = new List<KFace>();
			for ( int i = 0; i < vSeg; i++ )
				for ( int j = 0; j < hSeg; j++ )
				{
					// Seen from outside, counter-clockwise: down the meridian, then east; the
					// pole rows lose their repeated pole vertex.
					var loop = new List<KVertex> { at( i, j ), at( i + 1, j ) };
					if ( i + 1 < vSeg ) loop.Add( at( i + 1, j + 1 ) );
					if ( i > 0 ) loop.Add( at( i, j + 1 ) );
					var f = new KFace( sf );
					f.Loops.Add( loop );
					faces.Add( f );
				}
			return faces;
		}

		/// <summary>Torus on the Z = 0 plane around the Z axis: major radius r1, minor radius r2.</summary>
		public static List<KFace> Torus( double r1, double r2, int seg1, int seg2, int sf )
		{
			if ( seg1 < 3 ) seg1 = 3;
			if ( seg2 < 3 ) seg2 = 3;
			Func<int, int, KVertex> at = ( i, j ) =>
			{
				double a = 2 * Math.PI * i / seg1, b = 2 * Math.PI * j / seg2;
				var n = new V3( Math.Cos( b ) * Math.Cos( a ), Math.Cos( b ) * Math.Sin( a ), Math.Sin( b ) );
				var c = new V3( r1 * Math.Cos( a ), r1 * Math.Sin( a ), 0 );
				return new KVertex( c + n * r2, (double)i / seg1, (double)j / seg2, n );
			};
			var faces = new List<KFace>();
			for ( int i = 0; i < seg1; i++ )
				for ( int j = 0; j < seg2; j++ )
				{
					var f = new KFace( sf );
					f.Loops.Add( new List<KVertex> { at( i, j ), at( i + 1, j ), at( i + 1, j + 1 ), at( i, j + 1 ) } );
					faces.Add( f );
				}
			return faces;
		}

		/// <summary>
		/// Extrusion of a base face (loops[0] outer, others holes) along s: the base becomes the
		/// bottom, its copy moved by s the top, and each base edge a lateral quad.
		/// </summary>
		public static List<KFace> Sweep( List<List<V3>> loops, V3 s, int topSf, int bottomSf, int lateralSf )
		{
			var faces = new List<KFace>();
			if ( loops.Count == 0 || loops[ 0 ].Count < 3 || s.Length == 0 ) return faces;
			var oriented = new List<List<V3>>();
			for ( int k = 0; k < loops.Count; k++ )
			{
				var l = new List<V3>( loops[ k ] );
				if ( l.Count < 3 ) continue;
				double d = KFace.Newell( l.ConvertAll( p => new KVertex( p, 0, 0, new V3() ) ) ).Dot( s );
				// The bottom looks away from s; holes run the other way round.
				if ( ( k == 0 && d > 0 ) || ( k > 0 && d < 0 ) ) l.Reverse();
				oriented.Add( l );
			}
			faces.Add( KFace.Flat( bottomSf, oriented ) );
			var top = oriented.ConvertAll( l => { var t = l.ConvertAll( p => p + s ); t.Reverse(); return t; } );
			faces.Add( KFace.Flat( topSf, top ) );
			foreach ( var l in oriented )
				for ( int i = 0; i < l.Count; i++ )
				{
					V3 a = l[ i ], b = l[ ( i + 1 ) % l.Count ];
					if ( ( b - a ).Length == 0 ) continue;
					faces.Add( KFace.Flat( lateralSf, new List<List<V3>> { new List<V3> { b, a, a + s, b + s } } ) );
				}
			return faces;
		}

		/// <summary>
		/// A box standing on the plane n.p + d = 0 and reaching past the given bounds on its positive
		/// side; its face on the plane carries sectionSf. Intersecting a solid with it keeps the
		/// part above the plane.
		/// </summary>
		public static List<KFace> HalfSpace( V3 n, double d, V3 min, V3 max, int sectionSf )
		{
			double len = n.Length;
			V3 u = n.Unit();
			d /= len;
			V3 c = ( min + max ) * 0.5;
			double dist = u.Dot( c ) + d;
			V3 c0 = c - u * dist;
			double l = ( max - min ).Length + Math.Abs( dist ) + 1;
			V3 t1 = ( Math.Abs( u.X ) < 0.9 ? new V3( 1, 0, 0 ) : new V3( 0, 1, 0 ) ).Cross( u ).Unit();
			V3 t2 = u.Cross( t1 );
			var square = new List<V3> { c0 - t1 * l - t2 * l, c0 + t1 * l - t2 * l, c0 + t1 * l + t2 * l, c0 - t1 * l + t2 * l };
			return Sweep( new List<List<V3>> { square }, u * ( 2 * l ), sectionSf, sectionSf, sectionSf );
		}
	}
}
