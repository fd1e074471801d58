/*
 * Finds the children of an element that have a given system type and keeps only those whose
 * component properties do not carry a given manual flag. Two wrappers fix that flag to material or
 * to geometrical.
 */
using System;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyCore;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Collections;

using Brivelin.MeltaBex;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;

using Brivelin.CySolid;
using Brivelin.CySolid.Collections;


using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Collections;

namespace  Brivelin.AECPlus.Elements.Common
{
    public class ComponentBaseUtils
    {
        public static BaseObjectCollList FindChildrenOnlyNotMaterialManuel(AECElement element, Type sysType, bool searchUnderChildrens)
        {
            return FindChildrenOnlyNotManuel(element, sysType, ComponentManuelFlags.material, searchUnderChildrens);
        }
        public static BaseObjectCollList FindChildrenOnlyNotGeometricManuel(AECElement element, Type sysType, bool searchUnderChildrens)
        {
            return FindChildrenOnlyNotManuel(element, sysType, ComponentManuelFlags.geometrical, searchUnderChildrens);
        }

        public static BaseObjectCollList FindChildrenOnlyNotManuel(AECElement element, Type sysType, ComponentManuelFlags flag, bool searchUnderChildrens)
        {
            try
            {
                BaseObjectCollList children = new BaseObjectCollList();

                foreach (BaseObject o in element.FindChildren(sysType, searchUnderChildrens))
                {
                    // Only the first ComponentBaseProperties in the child's property list is
                    // checked. A child that has none is always kept.
                    ComponentBaseProperties p = null;
                    foreach (BaseProperties prop in o.Properties)
                    {
                        p = prop as ComponentBaseProperties; if (p != null) break;
                    }

                    if (p != null)
                    {
                        if (FlagSet.AnyFlagsSet(p.ManuelStatus, (int)flag)) continue;// not valid
                    }

                    children.Add(o);                
                }

                return children;

            }
            catch (Exception e)
            {
                Logging.Log(null, e.StackTrace, LoggingType.Debug);
                return new BaseObjectCollList();
            }
        }

    }



}
