using Brivelin.CyMath.Collections;
using Brivelin.CySolid.Collections;
using GarmeZo;

namespace Brivelin.AECPlus.Elements.Roof
{
	/// <summary>
	/// A crease of a merged roof with its section, or a changed surface, with the holes and the
	/// solids to be cut out of it.
	/// </summary>
	internal class _RoofCreaseConnection
	{
		public GarmeZoSection section;
		public GarmeZoCreaseBase edge;
		public GarmeZoSurface surface;
		public Poly3List holes;
		public SolidCollList solids;

		public _RoofCreaseConnection(GarmeZoSection section, GarmeZoCreaseBase edge, GarmeZoSurface surface)
		{
			this.section = section;
			this.edge = edge;
			this.surface = surface;
		}
	}
}
