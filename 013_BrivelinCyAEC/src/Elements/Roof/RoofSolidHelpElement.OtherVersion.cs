/*
 * Pairs a cached roof solid with the kind, offset distance, layer properties and dormer flag it
 * was built from, so a roof can tell whether a cached solid still matches a request.
 */
using Brivelin.CySolid;

namespace Brivelin.CyAEC.Elements.Roof
{

	public class RoofSolidHelpElement
	{
		public eRoofSolidTyp typ = eRoofSolidTyp.AboveConstructionLayer;
	   	public Solid theSolid = null;
		public GarmeZo.GarmeZoLayerProperties layerProps = null;
		public double distance;
        public bool withDF;

		/// <summary>
		/// No rebuild for a negative target distance; a rebuild when there is no cache or the
		/// distance changed; otherwise only when target layerProps differ. typ and withDF are not
		/// compared.
		/// </summary>
		public static bool TestCreate(RoofSolidHelpElement curr, RoofSolidHelpElement target)
		{
			if (target.distance < 0.0)
				return false;
			if (curr == null)
				return true;
			if (curr.distance != target.distance)
				return true;
			if (target.layerProps == null)
				return false;
            if (!target.layerProps.EqualTo(curr.layerProps))
				return true;

			return false;
		}

		public RoofSolidHelpElement(eRoofSolidTyp typ, Solid theSolid, GarmeZo.GarmeZoLayerProperties layerProps, double distance, bool stateW)
		{
			this.typ = typ;
			this.theSolid = theSolid;
			this.layerProps = layerProps;
			this.distance = distance;	
            this.withDF = stateW;
		}
	}
}
