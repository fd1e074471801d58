// Stand-in for the native solid kernel (see SolidCore.cs): triangulation of a planar face with
// holes (holes joined to the outer loop by bridge edges, then ear clipping).
using System;
using System.Collections.Generic;

namespace SolidCoreKernel
{
	internal static class Triangulator
	{
		public static List<List<KVertex>> Triangulate( List<List<KVertex>> loops, V3 n )
		{
			// Project on the main plane of the normal, keeping the outer loop counter-clockwise.
			int ax = Math.Abs( n.X ) >= Math.Abs( n.Y ) && Math.Abs( n.X ) >= Math.Abs( n.Z ) ? 0 : Math.Abs( n.Y ) >= Math.Abs( n.Z ) ? 1 : 2;
			double sign = ( ax == 0 ? n.X : ax == 1 ? n.Y : n.Z ) < 0 ? -1 : 1;
			Func<KVertex, double> X = v => ax == 0 ? v.P.Y : ax == 1 ? v.P.Z : v.P.X;
			Func<KVertex, double> Y = v => ( ax == 0 ? v.P.Z : ax == 1 ? v.P.X : v.P.Y ) * sign;

			var ring = new List<KVertex>( loops[ 0 ] );
			var holes = new List<List<KVertex>>();
			for ( int k = 1; k < loops.Count; k++ ) if ( loops[ k ].Count >= 3 ) holes.Add( loops[ k ] );
			holes.Sort( ( h1, h2 ) => MaxX( h2, X ).CompareTo( MaxX( h1, X ) ) );
			foreach ( var hole in holes )
			{
				int m = 0;
				for ( int i = 1; i < hole.Count; i++ ) if ( X( hole[ i ] ) > X( hole[ m ] ) ) m = i;
				int best = -1;
				double bestD = double.MaxValue;
				for ( int i = 0; i < ring.Count; i++ )
				{
					double dx = X( ring[ i ] ) - X( hole[ m ] ), dy = Y( ring[ i ] ) - Y( hole[ m ] );
					double d = dx * dx + dy * dy;
					if ( d >= bestD || !Visible( ring, holes, ring[ i ], hole[ m ], X, Y ) ) continue;
					best = i;
					bestD = d;
				}
				if ( best < 0 ) best = 0;
				var splice = new List<KVertex>();
				for ( int i = 0; i <= hole.Count; i++ ) splice.Add( hole[ ( m + i ) % hole.Count ] );
				splice.Add( ring[ best ] );
				ring.InsertRange( best + 1, splice );
			}

			var tris = new List<List<KVertex>>();
			var idx = new List<int>();
			for ( int i = 0; i < ring.Count; i++ ) idx.Add( i );
			int guard = ring.Count * ring.Count + 10;
			while ( idx.Count > 3 && guard-- > 0 )
			{
				bool clipped = false;
				for ( int k = 0; k < idx.Count; k++ )
				{
					KVertex a = ring[ idx[ ( k + idx.Count - 1 ) % idx.Count ] ], b = ring[ idx[ k ] ], c = ring[ idx[ ( k + 1 ) % idx.Count ] ];
					double cross = ( X( b ) - X( a ) ) * ( Y( c ) - Y( b ) ) - ( Y( b ) - Y( a ) ) * ( X( c ) - X( b ) );
					if ( cross <= 1e-12 ) continue;
					bool inside = false;
					foreach ( int j in idx )
					{
						var p = ring[ j ];
						if ( p == a || p == b || p == c || Same( p, a, X, Y ) || Same( p, b, X, Y ) || Same( p, c, X, Y ) ) continue;
						if ( InTriangle( X( p ), Y( p ), a, b, c, X, Y ) ) { inside = true; break; }
					}
					if ( inside ) continue;
					tris.Add( new List<KVertex> { a.Clone(), b.Clone(), c.Clone() } );
					idx.RemoveAt( k );
					clipped = true;
					break;
				}
				if ( !clipped ) break;
			}
			// Whatever is left (degenerate rests) is closed as a fan.
			for ( int k = 1; k + 1 < idx.Count; k++ )
			{
				var t = new List<KVertex> { ring[ idx[ 0 ] ].Clone(), ring[ idx[ k ] ].Clone(), ring[ idx[ k + 1 ] ].Clone() };
				if ( KFace.Newell( t ).Length > 1e-12 ) tris.Add( t );
			}
			return tris;
		}

		static double MaxX( List<KVertex> l, Func<KVertex, double> X )
		{
			double m = double.MinValue;
			foreach ( var v in l ) m = Math.Max( m, X( v ) );
			return m;
		}

		static bool Same( KVertex p, KVertex q, Func<KVertex, double> X, Func<KVertex, double> Y )
		{
			return Math.Abs( X( p ) - X( q ) ) < 1e-12 && Math.Abs( Y( p ) - Y( q ) ) < 1e-12;
		}

		static bool InTriangle( double px, double py, KVertex a, KVertex b, KVertex c, Func<KVertex, double> X, Func<KVertex, double> Y )
		{
			Func<KVertex, KVertex, double> side = ( u, v ) => ( X( v ) - X( u ) ) * ( py - Y( u ) ) - ( Y( v ) - Y( u ) ) * ( px - X( u ) );
			return side( a, b ) >= 0 && side( b, c ) >= 0 && side( c, a ) >= 0;
		}

		static bool Visible( List<KVertex> ring, List<List<KVertex>> holes, KVertex p, KVertex q, Func<KVertex, double> X, Func<KVertex, double> Y )
		{
			var all = new List<List<KVertex>>( holes ) { ring };
			foreach ( var l in all )
				for ( int i = 0; i < l.Count; i++ )
				{
					KVertex a = l[ i ], b = l[ ( i + 1 ) % l.Count ];
					if ( a == p || b == p || a == q || b == q ) continue;
					if ( Cross( X( p ), Y( p ), X( q ), Y( q ), X( a ), Y( a ), X( b ), Y( b ) ) ) return false;
				}
			return true;
		}

		static bool Cross( double x1, double y1, double x2, double y2, double x3, double y3, double x4, double y4 )
		{
			double d1 = ( x4 - x3 ) * ( y1 - y3 ) - ( y4 - y3 ) * ( x1 - x3 );
			double d2 = ( x4 - x3 ) * ( y2 - y3 ) - ( y4 - y3 ) * ( x2 - x3 );
			double d3 = ( x2 - x1 ) * ( y3 - y1 ) - ( y2 - y1 ) * ( x3 - x1 );
			double d4 = ( x2 - x1 ) * ( y4 - y1 ) - ( y2 - y1 ) * ( x4 - x1 );
			return ( ( d1 > 0 && d2 < 0 ) || ( d1 < 0 && d2 > 0 ) ) && ( ( d3 > 0 && d4 < 0 ) || ( d3 < 0 && d4 > 0 ) );
		}
	}
}
