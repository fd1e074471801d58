using System.Collections.Generic;
using System.Text;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;

namespace Brivelin.CyAEC.Elements
{
    /// <summary>
    /// Members the wall's parts call that no file held: the layer strip's end extension, the
    /// solid cache of the wall and layout type, the height up to the roof over the wall and the
    /// check of EnEV superstructure data applied to the wall.
    /// </summary>
    public partial class BaseWall
    {
        /// <summary>
        /// The length a layer strip reaches past the wall's start and end (GetLayerContour), so that
        /// it covers the joined ends (a mitre reaches past them) before it is cut to the wall outline:
        /// 2 m, as the layout intersector reaches past a wall's ends.
        /// </summary>
        internal static readonly double LayerStripExtension = 2.0;

        // Solids built for this wall by layer, outline, levels and materials: a rebuild with an
        // unchanged layer (a neighbour joined, the wall clipped again) takes a copy.
        [System.NonSerialized] private Dictionary<string, Solid> materialCache;
        private string wallTypeKey = string.Empty;
        private string layoutTypeKey = string.Empty;
        // The height the wall needs to reach the top of the roof over it (0: no roof over it).
        private double sizeAboveRoof;

        /// <summary>The cache starts for the wall type the wall has now (its materials).</summary>
        private void CacheDefaultWallTypes()
        {
            wallTypeKey = MaterialsKey(Props == null ? null : Props.Materials);
            materialCache = new Dictionary<string, Solid>();
        }

        /// <summary>The cache starts for the layout type the wall has now (its layers' materials).</summary>
        private void CacheDefaultLayoutTypes()
        {
            layoutTypeKey = MaterialsKey(LayoutProps == null ? null : LayoutProps.Materials);
            materialCache = new Dictionary<string, Solid>();
        }

        private static string MaterialsKey(System.Collections.IEnumerable materials)
        {
            StringBuilder key = new StringBuilder();
            if (materials != null)
                foreach (object m in materials)
                    key.Append(m is Materials.AECMaterial ? ((Materials.AECMaterial)m).Name : null).Append(';');
            return key.ToString();
        }

        private string MaterialCacheKey(Poly2 poly, string layerKey)
        {
            StringBuilder key = new StringBuilder(wallTypeKey).Append('|').Append(layoutTypeKey).Append('|').Append(layerKey);
            key.Append('|').Append(transformation.Matrix.Origin.z).Append('|').Append(Height);
            key.Append('|').Append(topMatID).Append(',').Append(bottomMatID).Append(',').Append(lateralMatID);
            if (Props.Materials.Count > lateralMatID && lateralMatID >= 0)
                key.Append(',').Append(Props.Materials[lateralMatID].VisuMaterialIndex);
            // the outline's points in sorted order: BuildSolid reverses the outline before it is
            // kept, so the key must not depend on the point order
            List<string> points = new List<string>();
            foreach (Vector2 p in poly.Points)
                points.Add(p.x.ToString("R") + "," + p.y.ToString("R"));
            points.Sort(System.StringComparer.Ordinal);
            key.Append('|').Append(string.Join(";", points.ToArray()));
            return key.ToString();
        }

        /// <summary>Single-layer wall: looked up under the whole-wall key.</summary>
        private bool IsInMaterialCache(Poly2 poly, bool wholeWall)
        {
            return wholeWall && TakeFromMaterialCache(MaterialCacheKey(poly, "wall"), 0);
        }

        private bool IsInMaterialCache(Poly2 poly, int layerIndex)
        {
            return TakeFromMaterialCache(MaterialCacheKey(poly, "layer" + layerIndex + MaterialsKey(new object[] { LayoutProps.Materials.Count > layerIndex ? LayoutProps.Materials[layerIndex] : null })), layerIndex);
        }

        private bool TakeFromMaterialCache(string key, int layerIndex)
        {
            Solid cached;
            if (materialCache == null || !materialCache.TryGetValue(key, out cached))
                return false;
            Solid s = (Solid)cached.Clone();
            s.Tag = LayoutProps.Layers[layerIndex];
            if (LayoutProps.Materials.Count > layerIndex)
                s.MaterialInfo = LayoutProps.Materials[layerIndex];
            Solids.Add(s);
            return true;
        }

        /// <summary>Keeps a copy of a layer's solid as BuildSolid made it.</summary>
        private void AddToMaterialCache(Poly2 poly, int layerIndex, Solid s)
        {
            if (materialCache == null)
                materialCache = new Dictionary<string, Solid>();
            materialCache[MaterialCacheKey(poly, "layer" + layerIndex + MaterialsKey(new object[] { LayoutProps.Materials.Count > layerIndex ? LayoutProps.Materials[layerIndex] : null }))] = (Solid)s.Clone();
            if (LayoutProps.Layers.Count == 1)
                materialCache[MaterialCacheKey(poly, "wall")] = (Solid)s.Clone();
        }

        /// <summary>
        /// With automatic height: the height from the wall's bottom up to the highest point of the
        /// roofs whose solids stand over the wall's outline (the roof clipping then cuts the wall).
        /// Returns whether such a roof was found.
        /// </summary>
        private bool DetermineSizeOfWallAboveRoof()
        {
            sizeAboveRoof = 0;
            if (Props == null || !Props.AutoHeight || Document == null || topViewEdges == null || topViewEdges.PointCount < 3)
                return false;
            BEnvironment env = AECManager.GetEnvironment(Document);
            if (env == null)
                return false;
            BBox2 wallBox = topViewEdges.GetBBox();
            double bottom = transformation.Matrix.Origin.z;
            foreach (BaseRoof roof in env.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true))
            {
                foreach (Solid s in roof.Solids)
                {
                    BBox3 box = s.FacesPolys().GetBBox();
                    if (box == null || box.max.x < wallBox.min.x || box.min.x > wallBox.max.x || box.max.y < wallBox.min.y || box.min.y > wallBox.max.y)
                        continue;
                    if (box.max.z - bottom > sizeAboveRoof)
                        sizeAboveRoof = box.max.z - bottom;
                }
            }
            return sizeAboveRoof > 0;
        }

        /// <summary>
        /// Gives the wall the height up to the roof over it, if one was found; returns true when
        /// the wall keeps its own height.
        /// </summary>
        private bool SetHeightOfWallAboveRoof()
        {
            if (sizeAboveRoof <= 0 || Util.NearZero(sizeAboveRoof - Height))
                return true;
            Height = sizeAboveRoof;
            return false;
        }

        /// <summary>
        /// EnEV superstructure data applied to a wall must be of a wall type; a ceiling's, floor's
        /// or roof's superstructure is refused (job 150009).
        /// </summary>
        private bool OnApplyingDataEsstDependent(System.Collections.IList dataObjects)
        {
            if (dataObjects == null)
                return true;
            foreach (object o in dataObjects)
            {
                Energy.Enev.EnevSuperstructureProperties props = o as Energy.Enev.EnevSuperstructureProperties;
                if (props == null)
                    continue;
                switch (props.Data == null ? Energy.Enev.eEnevSuperstructureType.nothing : props.Data.Type)
                {
                    case Energy.Enev.eEnevSuperstructureType.nothing:
                    case Energy.Enev.eEnevSuperstructureType.outerWall:
                    case Energy.Enev.eEnevSuperstructureType.innerWall:
                    case Energy.Enev.eEnevSuperstructureType.wallToSill:
                    case Energy.Enev.eEnevSuperstructureType.basementWall:
                    case Energy.Enev.eEnevSuperstructureType.wallToUnheatedZone:
                        break;
                    default:
                        return false;
                }
            }
            return true;
        }
    }
}
