// Stand-in for the native solid kernel (see SolidCore.cs): a plain 3D vector of the kernel.
using System;

namespace SolidCoreKernel
{
	internal struct V3
	{
		public double X, Y, Z;

		public V3( double x, double y, double z ) { X = x; Y = y; Z = z; }

		public static V3 operator +( V3 a, V3 b ) { return new V3( a.X + b.X, a.Y + b.Y, a.Z + b.Z ); }
		public static V3 operator -( V3 a, V3 b ) { return new V3( a.X - b.X, a.Y - b.Y, a.Z - b.Z ); }
		public static V3 operator -( V3 a ) { return new V3( -a.X, -a.Y, -a.Z ); }
		public static V3 operator *( V3 a, double s ) { return new V3( a.X * s, a.Y * s, a.Z * s ); }

		public double Dot( V3 b ) { return X * b.X + Y * b.Y + Z * b.Z; }
		public V3 Cross( V3 b ) { return new V3( Y * b.Z - Z * b.Y, Z * b.X - X * b.Z, X * b.Y - Y * b.X ); }
		public double Length { get { return Math.Sqrt( Dot( this ) ); } }

		public V3 Unit()
		{
			double l = Length;
			return l > 1e-300 ? this * ( 1.0 / l ) : new V3();
		}

		public static V3 Lerp( V3 a, V3 b, double t ) { return a + ( b - a ) * t; }
	}
}
