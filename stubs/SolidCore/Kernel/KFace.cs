// Stand-in for the native solid kernel (see SolidCore.cs): a planar face. Loops[0] is the outer
// boundary, the others are holes. The kernel keeps faces outward: the outer loop runs counter-
// clockwise seen from outside and holes the other way round; vertex normals point outward.
using System;
using System.Collections.Generic;

namespace SolidCoreKernel
{
	internal sealed class KFace
	{
		public readonly List<List<KVertex>> Loops = new List<List<KVertex>>();
		public int Sf;

		public KFace( int sf ) { Sf = sf; }

		public KFace Clone()
		{
			var f = new KFace( Sf );
			foreach ( var loop in Loops ) f.Loops.Add( loop.ConvertAll( v => v.Clone() ) );
			return f;
		}

		/// <summary>Newell vector of a loop: its direction is the loop normal, its length twice the area.</summary>
		public static V3 Newell( List<KVertex> loop )
		{
			var n = new V3();
			for ( int i = 0; i < loop.Count; i++ )
			{
				V3 a = loop[ i ].P, b = loop[ ( i + 1 ) % loop.Count ].P;
				n.X += ( a.Y - b.Y ) * ( a.Z + b.Z );
				n.Y += ( a.Z - b.Z ) * ( a.X + b.X );
				n.Z += ( a.X - b.X ) * ( a.Y + b.Y );
			}
			return n;
		}

		/// <summary>Net area vector of the face (holes run the other way, so they subtract).</summary>
		public V3 AreaVector()
		{
			var n = new V3();
			foreach ( var loop in Loops ) n = n + Newell( loop );
			return n * 0.5;
		}

		/// <summary>A flat face from points: planar texture coordinates and the face normal at each vertex.</summary>
		public static KFace Flat( int sf, List<List<V3>> loops )
		{
			var face = new KFace( sf );
			if ( loops.Count == 0 ) return face;
			var pts = loops[ 0 ];
			var tmp = pts.ConvertAll( p => new KVertex( p, 0, 0, new V3() ) );
			V3 n = Newell( tmp ).Unit();
			foreach ( var l in loops )
			{
				face.Loops.Add( l.ConvertAll( p => { double u, v; PlanarUV( p, n, out u, out v ); return new KVertex( p, u, v, n ); } ) );
			}
			return face;
		}

		/// <summary>Texture coordinates by projection on the main plane of the normal.</summary>
		public static void PlanarUV( V3 p, V3 n, out double u, out double v )
		{
			double ax = Math.Abs( n.X ), ay = Math.Abs( n.Y ), az = Math.Abs( n.Z );
			if ( az >= ax && az >= ay ) { u = p.X; v = p.Y; }
			else if ( ax >= ay ) { u = p.Y; v = p.Z; }
			else { u = p.X; v = p.Z; }
		}
	}
}
