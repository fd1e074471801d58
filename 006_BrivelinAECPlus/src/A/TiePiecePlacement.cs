/*
 * Records where one tie piece goes: its two planes, an optional parent, a beam and flags. Copy
 * duplicates the planes. HasResult reports whether either plane edge has been filled in.
 */
using System;

using Brivelin.CyMath;
using Brivelin.AECPlus.BatiRoof;

using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
namespace A
{
    class TiePiecePlacement
    {
        public TiePiece TiePiece = null;
        public int Index = -1;
        /// <summary>
        /// Set from the two planes passed to a constructor. Both constructors create it, so it is
        /// non-null unless reassigned.
        /// </summary>
        public PlanePair Planes = null;
        public TiePiecePlacement Parent = null;
        public BeamTiePiece Beam = null;
        public bool FirstFlag = false;
        public bool SecondFlag = false;
        // the existing tie it was paired with stays free for the next axis (the roof shape's insert)
        public bool ReserveExistTiepiece = false;

        public TiePiecePlacement(TiePiece tiePiece, PlanePN firstPlane, PlanePN secondPlane)
        {
            TiePiece = tiePiece;
            Planes = new PlanePair(firstPlane, secondPlane);
        }

        public TiePiecePlacement(TiePiece tiePiece, PlanePN firstPlane, PlanePN secondPlane, TiePiecePlacement parent)
        {
            TiePiece = tiePiece;
            Parent = parent;
            Planes = new PlanePair(firstPlane, secondPlane);
        }

        /// <summary>
        /// Both planes are cloned, but TiePiece and Parent are shared. Index, Beam, both flags and
        /// ReserveExistTiepiece return to their defaults in the copy.
        /// </summary>
        public TiePiecePlacement Copy()
        {
            PlanePN firstPlane = Planes.First.Clone() as PlanePN;
            PlanePN secondPlane = Planes.Second.Clone() as PlanePN;
            return new TiePiecePlacement(TiePiece, firstPlane, secondPlane, Parent);
        }

        /// <summary>
        /// True as soon as either edge of the plane pair is set; a null Planes gives false.
        /// </summary>
        public bool HasResult
        {
            get
            {
                if (Planes != null)
                {
                    if (Planes.FirstEdge != null || Planes.SecondEdge != null)
                    {
                        return true;
                    }
                }
                return false;
            }
        }
    }
}
