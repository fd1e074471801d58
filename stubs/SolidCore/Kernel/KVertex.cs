// Stand-in for the native solid kernel (see SolidCore.cs): a face vertex with texture coordinates
// and normal, in kernel units.
namespace SolidCoreKernel
{
	internal sealed class KVertex
	{
		public V3 P;
		public double U, V;
		public V3 N;

		public KVertex( V3 p, double u, double v, V3 n ) { P = p; U = u; V = v; N = n; }

		public KVertex Clone() { return new KVertex( P, U, V, N ); }

		public KVertex Lerp( KVertex o, double t )
		{
			return new KVertex( V3.Lerp( P, o.P, t ), U + ( o.U - U ) * t, V + ( o.V - V ) * t, V3.Lerp( N, o.N, t ).Unit() );
		}
	}
}
