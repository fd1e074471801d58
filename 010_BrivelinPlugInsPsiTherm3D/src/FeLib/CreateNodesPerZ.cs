/*
 * Stores mesh nodes level by level and merges points that lie within 1E-05 of one already stored,
 * so each location yields a single node. A point whose z matches the plane at the requested level
 * or at one of its two neighbours goes to that level's in-plane list. The global order then refers
 * to it through a SubBit2 that holds its level and position. Any other point goes to the level's
 * off-plane list and is its own global entry. createNodeList replays m_subBits in creation order,
 * and node type and parent are settled only at that point.
 */
using Brivelin.CyMath.Collections;
using Brivelin.PlugIns.PsiTherm3D.Mesh;
using System;
using System.Collections.Generic;
using System.Linq;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo.Collections;
namespace Brivelin.PlugIns.PsiTherm3D.FeLib
{
    class CreateNodesPerZ
    {
        /// <summary>
        /// Entry in the global creation order; m_index is its position in m_subBits when created,
        /// and the base get_node yields null.
        /// </summary>
        internal abstract class SubBit
        {
            internal int m_index;

            public SubBit(int index)
            {
                m_index = index;
            }

            public virtual MeshNode get_node(CreateNodesPerZ s)
            {
                return null;
            }
        }

        /// <summary>
        /// Indirect entry for an in-plane point: the node lives in
        /// m_sequences[m_level].lrfs[m_levelIndex], which holds because createLrfs only appends to
        /// lrfs.
        /// </summary>
        internal class SubBit2 : SubBit
        {
            internal int m_level;
            internal int m_levelIndex;

            public SubBit2(int index, int level,
                int levelIndex) : base(index)
            {
                m_level = level;
                m_levelIndex = levelIndex;
            }

            public override MeshNode get_node(CreateNodesPerZ s)
            {
                SubLevel2 subLevel2 =
                    s.m_sequences[m_level].lrfs[m_levelIndex];
                subLevel2.m_node.parentObject = subLevel2.m_parent;
                subLevel2.calcType();
                return subLevel2.m_node;
            }
        }

        /// <summary>
        /// One merged point: its node, the polygon that first created it, and the counters read by
        /// calcType.
        /// </summary>
        internal class SubLevel2 : SubBit
        {
            internal MeshNode m_node;
            internal MeshSuperElement m_parent;
            internal int m_ncons;
            /// <summary>
            /// Incremented each time the point is requested again for a polygon that is not Equal
            /// to m_parent.
            /// </summary>
            internal int m_nDiffParents;
            public SubLevel2(int index, double x,
                double y, double z, MeshSuperElement poly)
                : base(index)
            {
                m_node = new MeshNode(x, y, z, 0);
                m_parent = poly;
            }
            public override MeshNode get_node(CreateNodesPerZ s)
            {
                calcType();
                m_node.parentObject = m_parent;
                return m_node;
            }

            /// <summary>
            /// Rebuilds the flags from zero, so repeated calls leave no stale bits. Example:
            /// m_ncons 30 and m_nDiffParents 2 give 1 | 4 = 5; m_ncons 10 with no other parent
            /// gives 0.
            /// </summary>
            public void calcType()
            {
                m_node.type = 0;
                if (m_ncons >= 24)
                    m_node.type |= 1;
                if (m_nDiffParents > 0)
                    m_node.type |= 4;
            }
            public Vector3 Coord
            {
                get { return m_node.coord; }
            }
        }

        /// <summary>
        /// Per-plane storage: lrfs holds points on the plane, matched by x and y only; lfts holds
        /// points off it, matched by all three coordinates.
        /// </summary>
        internal class Sequence
        {
            internal List<SubLevel2> lrfs =
                new List<SubLevel2>();
            internal List<SubLevel2> lfts =
                new List<SubLevel2>();

            public Sequence()
            {
            }

            /// <summary>
            /// Returns the first in-plane point whose x and y are each within 1E-05, bounds
            /// included. Example: a stored (2, 3) matches (2.000005, 2.99999) but not (2.00002, 3).
            /// </summary>
            public SubLevel2 findSubLevel2(double x,
                double y)
            {
                foreach (SubLevel2 subLevel2 in lrfs)
                {
                    if (x < subLevel2.m_node.coord.x - 1E-05)
                        continue;
                    if (y < subLevel2.m_node.coord.y - 1E-05)
                        continue;
                    if (x > subLevel2.m_node.coord.x + 1E-05)
                        continue;
                    if (y > subLevel2.m_node.coord.y + 1E-05)
                        continue;
                    return subLevel2;
                }
                return null;
            }

            public SubLevel2 findSubLevel2(Vector3 coord)
            {
                foreach (SubLevel2 subLevel2 in lfts)
                {
                    if (coord.x < subLevel2.m_node.coord.x - 1E-05)
                        continue;
                    if (coord.y < subLevel2.m_node.coord.y - 1E-05)
                        continue;
                    if (coord.z < subLevel2.m_node.coord.z - 1E-05)
                        continue;
                    if (coord.x > subLevel2.m_node.coord.x + 1E-05)
                        continue;
                    if (coord.y > subLevel2.m_node.coord.y + 1E-05)
                        continue;
                    if (coord.z > subLevel2.m_node.coord.z + 1E-05)
                        continue;
                    return subLevel2;
                }
                return null;
            }
        }

        private Sequence[] m_sequences;
        private List<SubBit> m_subBits;
        private double[] zPlanes;
        public CreateNodesPerZ(double[] zPlanes)
        {
            this.zPlanes = zPlanes;
            m_sequences = new Sequence[zPlanes.Length];
            for (int i = 0; i < m_sequences.Length; i++)
            {
                m_sequences[i] = new Sequence();
            }
            m_subBits = new List<SubBit>();

        } 

        public SubLevel2 createLrfs(int zPlaneIndex,
            double x, double y,
            MeshSuperElement poly)
        {
            Sequence seq = m_sequences[zPlaneIndex];
            SubLevel2 node_2 = seq.findSubLevel2(x, y);
            if (node_2 == null)
            {
                // The new global index is the next m_subBits slot, and the SubBit2 records the
                // position the point is about to take in lrfs, so it is built before the Add.
                int index = m_subBits.Count;
                SubLevel2 subLevel2 = new SubLevel2(index,
                    x, y, zPlanes[zPlaneIndex], poly);
                SubBit2 subBit2 = new SubBit2(index,
                    zPlaneIndex, seq.lrfs.Count);
                seq.lrfs.Add(subLevel2);
                m_subBits.Add(subBit2);
                return subLevel2;
            }
            // A repeat request from a different polygon marks the point as shared; the same
            // polygon leaves the counter unchanged.
            if (!node_2.m_parent.Equals(poly))
                node_2.m_nDiffParents++;
            return node_2;
        } 

        /// <summary>
        /// Tries the planes at iLevel - 1, iLevel and iLevel + 1 in that order, skipping levels
        /// outside the array. If none lies within 1E-05 of coord.z, the point is stored off-plane
        /// at iLevel, which must then be valid. Example: zPlanes {0, 1, 2}, iLevel 1, z 2.000001:
        /// level 2 matches, so createLrfs(2, ...) is called.
        /// </summary>
        public SubLevel2 makeSubLevel2(int iLevel, Vector3 coord, MeshSuperElement parentObject)
        {
            Sequence sequence = null;
            int foundLevel = -1;
            for (int offset = -1; offset < 2; offset++)
            {
                int level = offset + iLevel;
                if (level >= 0 && level < m_sequences.Length)
                {
                    if (Math.Abs(zPlanes[level] - coord.z) < 1E-05)
                    {
                        sequence = m_sequences[level];
                        foundLevel = level;
                        break;
                    }
                }
            }
            if (sequence != null)
                return createLrfs(foundLevel, coord.x, coord.y,
                    parentObject);

            sequence = m_sequences[iLevel];
            SubLevel2 subLevel = sequence.findSubLevel2(coord);
            if (subLevel == null)
            {
                SubLevel2 subLevel2 = new SubLevel2(
                    m_subBits.Count, coord.x, coord.y, coord.z,
                    parentObject);
                sequence.lfts.Add(subLevel2);
                m_subBits.Add(subLevel2);
                return subLevel2;
            }
            if (!subLevel.m_parent.Equals(parentObject))
                subLevel.m_nDiffParents++;
            return subLevel;
        }

        /// <summary>
        /// Appends one node per entry in creation order, so appended positions follow m_index. Call
        /// it only after all points are added, since types and parents are fixed here.
        /// </summary>
        public void createNodeList(BaseList<MeshNode> nodes)
        {
            foreach (SubBit subBit in m_subBits)
            {
                nodes.Add(subBit.get_node(this));
            }
        }
    } 
}
