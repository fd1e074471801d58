/*
 * Static helpers that rework an AECElement's solids. They subtract the solids of the elements
 * listed in its diff GUIDs, cut openings, and rebuild face polygons from the solids.
 */
using System;
using System.Linq;
using Brivelin.CyAEC.Elements;
using Brivelin.CySolid.Collections;
using Brivelin.CyCore.Collections;

namespace DortaRo.Elements
{
	public class NcElementUtils
	{
		public NcElementUtils()
		{
		}
        /// <summary>
        /// Elements that aren't INcElement are left unchanged. For each listed GUID that resolves
        /// to an AECElement, that element's solids are built if it has none. A clone of its first
        /// solid is then subtracted from every solid of ele, leaving the other element's own solid
        /// intact. GUIDs that resolve to nothing are skipped.
        /// </summary>
        internal static void DifferenceSolids(AECElement ele)
        {
            INcElement elem = ele as INcElement;
            if (elem == null)
            {
                return;
            }
            if (elem.DiffElementGuids.Count > 0)
            {
                Brivelin.CyCore.Collections.IGuidEnumerator gEnum = elem.DiffElementGuids.GetEnumerator();
                while (gEnum.MoveNext())
                {
                    System.Guid gd = gEnum.Current;
                    AECElement dele = ele.Document.FindBaseObjectByGuid(gd) as AECElement;
                    if (dele != null)
                    {
                        if (dele.Solids.Count < 1)
                        {
                            dele.ConstructSolidGeometry();
                        }
                        if (dele.Solids.Count >= 1)
                        {
                            ISolidEnumerator solidEnumerator = ele.Solids.GetEnumerator();
                            while (solidEnumerator.MoveNext())
                            {
                                solidEnumerator.Current.Difference(dele.Solids[0].Clone() as Brivelin.CySolid.Solid);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Cuts the openings registered on the element out of its new solids.
        /// </summary>
        internal static void CreateOpeningArea(AECElement ele)
        {
            ele.CutOutOpenings();
        }

        /// <summary>
        /// Fills the element's face polygons, which the area calculations read, anew from its solids.
        /// </summary>
        internal static void CreateCalculationPolys2(AECElement ele)
        {
            // Cleared first so that repeated calls don't pile up polygons.
            ele.FacesPolys.Clear();
            foreach (Brivelin.CySolid.Solid solid in ele.Solids)
            {
                ele.FacesPolys.AddRange(solid.FacesPolys());
            }
        }
	}
}
