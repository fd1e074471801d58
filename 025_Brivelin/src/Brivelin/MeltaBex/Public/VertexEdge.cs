/*
 * Plain struct of four int fields and a double named dot. Every copy holds its own values.
 */
using Brivelin.CyMath;

namespace Brivelin.MeltaBex.Public
{
  public struct VertexEdge
	{
		public int v1;
		public int v2;
		public int f1;
		public int f2;
		public double dot;
	};
}
