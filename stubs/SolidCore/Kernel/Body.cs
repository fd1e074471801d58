// Stand-in for the native solid kernel (see SolidCore.cs): a solid held as its boundary, a list
// of outward planar faces in kernel units. An empty list is the empty solid (direct space).
using System;
using System.Collections.Generic;

namespace SolidCoreKernel
{
	internal sealed class Body
	{
		public List<KFace> Faces = new List<KFace>();

		public Body Clone()
		{
			var b = new Body();
			b.Faces = Faces.ConvertAll( f => f.Clone() );
			return b;
		}

		/// <summary>
		/// Applies an affine map given as 12 numbers, row-vector style: p' = p * M + T with
		/// M = m[0..8] (rows) and T = m[9..11]. A mirroring map turns the loops round so the faces
		/// stay outward.
		/// </summary>
		public void Transform( double[] m )
		{
			double det = m[ 0 ] * ( m[ 4 ] * m[ 8 ] - m[ 5 ] * m[ 7 ] ) - m[ 1 ] * ( m[ 3 ] * m[ 8 ] - m[ 5 ] * m[ 6 ] ) + m[ 2 ] * ( m[ 3 ] * m[ 7 ] - m[ 4 ] * m[ 6 ] );
			foreach ( var f in Faces )
				foreach ( var loop in f.Loops )
				{
					foreach ( var v in loop )
					{
						V3 p = v.P, n = v.N;
						v.P = new V3( p.X * m[ 0 ] + p.Y * m[ 3 ] + p.Z * m[ 6 ] + m[ 9 ], p.X * m[ 1 ] + p.Y * m[ 4 ] + p.Z * m[ 7 ] + m[ 10 ], p.X * m[ 2 ] + p.Y * m[ 5 ] + p.Z * m[ 8 ] + m[ 11 ] );
						// Normals go through the cofactor matrix (inverse transpose times det).
						V3 r0 = new V3( m[ 0 ], m[ 1 ], m[ 2 ] ), r1 = new V3( m[ 3 ], m[ 4 ], m[ 5 ] ), r2 = new V3( m[ 6 ], m[ 7 ], m[ 8 ] );
						V3 c0 = r1.Cross( r2 ), c1 = r2.Cross( r0 ), c2 = r0.Cross( r1 );
						v.N = ( c0 * n.X + c1 * n.Y + c2 * n.Z ) * Math.Sign( det );
						v.N = v.N.Unit();
					}
					if ( det < 0 ) loop.Reverse();
				}
		}

		public void Revert()
		{
			foreach ( var f in Faces )
				foreach ( var loop in f.Loops )
				{
					loop.Reverse();
					foreach ( var v in loop ) v.N = -v.N;
				}
		}

		/// <summary>Signed volume by the divergence theorem over fan triangles of every loop.</summary>
		public double Volume()
		{
			double vol = 0;
			foreach ( var f in Faces )
				foreach ( var loop in f.Loops )
					for ( int i = 1; i + 1 < loop.Count; i++ )
						vol += loop[ 0 ].P.Dot( loop[ i ].P.Cross( loop[ i + 1 ].P ) ) / 6.0;
			return vol;
		}

		public double Area()
		{
			double a = 0;
			foreach ( var f in Faces ) a += f.AreaVector().Length;
			return a;
		}

		/// <summary>Centroid of the enclosed volume; the vertex mean when the volume is nil.</summary>
		public V3 CenterOfMass()
		{
			double vol = 0;
			var c = new V3();
			var mean = new V3();
			int count = 0;
			foreach ( var f in Faces )
				foreach ( var loop in f.Loops )
				{
					foreach ( var v in loop ) { mean = mean + v.P; count++; }
					for ( int i = 1; i + 1 < loop.Count; i++ )
					{
						V3 a = loop[ 0 ].P, b = loop[ i ].P, d = loop[ i + 1 ].P;
						double tv = a.Dot( b.Cross( d ) ) / 6.0;
						vol += tv;
						c = c + ( a + b + d ) * ( tv / 4.0 );
					}
				}
			if ( Math.Abs( vol ) > 1e-12 ) return c * ( 1.0 / vol );
			return count > 0 ? mean * ( 1.0 / count ) : new V3();
		}

		/// <summary>True when every face has an outer loop of three or more finite vertices.</summary>
		public bool IsSound()
		{
			foreach ( var f in Faces )
			{
				if ( f.Loops.Count == 0 || f.Loops[ 0 ].Count < 3 ) return false;
				foreach ( var loop in f.Loops )
					foreach ( var v in loop )
						if ( double.IsNaN( v.P.X + v.P.Y + v.P.Z ) || double.IsInfinity( v.P.X + v.P.Y + v.P.Z ) ) return false;
			}
			return true;
		}

		public void GetBounds( out V3 min, out V3 max )
		{
			min = new V3( double.MaxValue, double.MaxValue, double.MaxValue );
			max = new V3( double.MinValue, double.MinValue, double.MinValue );
			foreach ( var f in Faces )
				foreach ( var loop in f.Loops )
					foreach ( var v in loop )
					{
						min = new V3( Math.Min( min.X, v.P.X ), Math.Min( min.Y, v.P.Y ), Math.Min( min.Z, v.P.Z ) );
						max = new V3( Math.Max( max.X, v.P.X ), Math.Max( max.Y, v.P.Y ), Math.Max( max.Z, v.P.Z ) );
					}
		}
	}
}
