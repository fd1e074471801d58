using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Elements
{
    /// <summary>
    /// Members the parts of another version call under their own names, joined
    /// with this version's helpers that do the same work.
    /// </summary>
    public partial class BaseWall
    {
        private void ConstructHullSolid() { CreateHullSolid(); }
        private void RefreshWallSides() { BuildWallSides(); }
        private Poly2List BuildTopViewPolys() { return GetOpeningTopViewPolys(); }
        private void InsertWallOutline(ViewMan2D viewMan, Poly2List cutOuts) { DrawWallFaces(viewMan, cutOuts); }
        private void InsertAnchorPoints(ViewMan2D viewMan, Poly2List cutOuts) { WriteAnchorPoints(); }
        private void ApplyVisuMaterial(IMaterial visuMaterial, bool copyValues, int matID, Transform3D transform) { ReplaceMaterialVisual(visuMaterial, copyValues, matID, transform); }

        /// <summary>An opening takes its depth and height from the wall it sits in.</summary>
        private void SetOpeningLocation(BaseOpening opening)
        {
            if (opening != null)
                opening.OnParentChanged();
        }


        /// <summary>
        /// Takes an opening out of the wall: it leaves the wall's openings, the wall's solids are
        /// built again without its cut and, if asked, the rooms are updated.
        /// </summary>
        private void RemoveOpeningFromWall(IAECElement child, bool rebuild, bool updateRooms)
        {
            BaseOpening opening = child as BaseOpening;
            if (opening != null && Openings.Contains(opening))
                RemoveOpening(opening);
            if (rebuild)
                ConstructSolidGeometry();
            if (updateRooms)
                AECManager.UpdateRooms(this);
        }

        /// <summary>Joins the beginning (left) or the end (right) again with the walls recorded there.</summary>
        private bool IntersectLeftWall() { return WallIntersector.IntersectEnd(this, IntersectionLocation.Beginning); }
        private bool IntersectRightWall() { return WallIntersector.IntersectEnd(this, IntersectionLocation.End); }

        /// <summary>The layers and the marker of the input side.</summary>
        private void InsertAdditional2DRep(ViewMan2D viewMan)
        {
            DrawLayers(viewMan, GetOpeningTopViewPolys());
            DrawSideMarker(viewMan);
        }

        /// <summary>The walls of the adjacent storey (below by default) that the opening (or, without one, this wall's box) meets.</summary>
        public BaseWallList GetWallsFromAdjacentStory(BaseOpening opening, bool above = false)
        {
            return GetWallsFromAdjacentStory(opening, above, true);
        }

        /// <summary>A changed child (an opening) gets its geometry rebuilt before the wall cuts it again.</summary>
        private void UpdateChildElement(IAECElement child)
        {
            AECElement element = child as AECElement;
            if (element != null)
                element.ConstructSolidGeometry();
        }

        /// <summary>Takes the wall's pick handlers off its document; false without a document.</summary>
        private bool DetachDocumentEvents()
        {
            if (objectDocument == null)
                return false;
            objectDocument.SelectingBaseObject -= new SelectObjectEventHandler(MD_SelectBaseObject);
            objectDocument.DeselectingBaseObject -= new SelectObjectEventHandler(MD_DeselectBaseObject);
            return true;
        }

        /// <summary>The wall subscribes to no foil events in this version: nothing to take off.</summary>
        private bool DetachFoilEvents() { return false; }

        /// <summary>The face segment nearest to the point.</summary>
        private WallSegment GetClosestSegment(Vector2 point)
        {
            WallSegment closest = null;
            double distance = double.MaxValue;
            for (int i = 0; wallSides != null && !wallSides.IsEmpty && i < 4; i++)
                foreach (WallSegment segment in wallSides[i].Segments)
                {
                    double d = segment.GetDistanceTo(point);
                    if (d < distance)
                    {
                        distance = d;
                        closest = segment;
                    }
                }
            return closest;
        }

        /// <summary>The first face segment that uses the material.</summary>
        private WallSegment FindSegmentByMaterial(int matID)
        {
            for (int i = 0; wallSides != null && !wallSides.IsEmpty && i < 4; i++)
                foreach (WallSegment segment in wallSides[i].Segments)
                    if (segment.MatID == matID)
                        return segment;
            return null;
        }
    }
}
