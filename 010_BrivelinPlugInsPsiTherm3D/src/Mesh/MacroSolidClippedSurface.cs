/*
 * Stores a double array, an edge array and an untyped tag as one clipping result, keeping the
 * array references it is given.
 */
namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
	public class MacroSolidClippedSurface
	{
		public double[] lambdaList;

        public MacroSolidEdge[] edgeList;

		public object tag;

		public MacroSolidClippedSurface(double[] lambdaList, MacroSolidEdge[] edgeList) 
		{ 
		  this.lambdaList = lambdaList;
		  this.edgeList = edgeList;
		}
	}
}
