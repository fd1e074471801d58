using System;
using System.Collections.Generic;

using Brivelin.PlugIns.PsiTherm3D.Mesh;

namespace A
{
    /// <summary>
    /// The face graph of a macro element that is cut up into tetrahedra: its nodes (et), each with
    /// its neighbours along the face edges, and its faces (eu) by node position in et. With
    /// checkEdges (eq) the nodes on a corner or border of the element are marked (xp).
    /// </summary>
    internal class QS
    {
        // the node types of MeshNode.type that lie on an edge of the element (MacroBaseEle's
        // NodeOnCorner and NodeOnBorder)
        private const int NodeOnEdge = 8 | 16;

        /// <summary>
        /// A node of the graph: M is its index in the mesh's coords, L its own position in et, xq
        /// the positions in et of its neighbours, xp whether it lies on a corner or border of the
        /// element.
        /// </summary>
        internal class TS
        {
            public int M;
            public int L;
            public List<int> xq = new List<int>();
            public bool xp;
        }

        /// <summary>
        /// A face of the graph: xw the mesh face, L the positions in et of its nodes in face order.
        /// </summary>
        internal class HS
        {
            public MacroSolidSurface xw;
            public int[] L;
        }

        private MacroMesh mesh;
        private Dictionary<int, int> positions = new Dictionary<int, int>();

        public bool eq;
        public List<TS> et = new List<TS>();
        public List<HS> eu = new List<HS>();

        public QS(MacroMesh mesh, bool checkEdges)
        {
            this.mesh = mesh;
            this.eq = checkEdges;
        }

        /// <summary>
        /// Adds a face; its nodes join the graph when they are new.
        /// </summary>
        public void L(MacroSolidSurface face)
        {
            HS hs = new HS();
            hs.xw = face;
            hs.L = new int[face.indexList.Length];
            for (int i = 0; i < face.indexList.Length; i++)
            {
                int index = face.indexList[i];
                int pos;
                if (!positions.TryGetValue(index, out pos))
                {
                    TS node = new TS();
                    node.M = index;
                    pos = et.Count;
                    node.L = pos;
                    et.Add(node);
                    positions.Add(index, pos);
                }
                hs.L[i] = pos;
            }
            eu.Add(hs);
        }

        /// <summary>
        /// Drops the faces with fewer than three nodes: they span no triangle.
        /// </summary>
        public void L()
        {
            eu.RemoveAll(delegate (HS face) { return face.L.Length < 3; });
        }

        /// <summary>
        /// Links each node to its neighbours along the face edges and, with eq, marks the nodes on
        /// a corner or border of the element.
        /// </summary>
        public void M()
        {
            foreach (TS node in et)
            {
                node.xq.Clear();
                node.xp = eq && (mesh.coords[node.M].type & NodeOnEdge) != 0;
            }
            foreach (HS face in eu)
            {
                for (int i = 0; i < face.L.Length; i++)
                {
                    int a = face.L[i];
                    int b = face.L[(i + 1) % face.L.Length];
                    if (a == b)
                        continue;
                    if (!et[a].xq.Contains(b))
                        et[a].xq.Add(b);
                    if (!et[b].xq.Contains(a))
                        et[b].xq.Add(a);
                }
            }
        }

        /// <summary>
        /// The separate parts of the graph (faces joined through shared nodes), each a graph of
        /// its own; empty when the graph is one part.
        /// </summary>
        public List<QS> aax()
        {
            List<QS> parts = new List<QS>();
            int[] partOfNode = new int[et.Count];
            for (int i = 0; i < partOfNode.Length; i++)
                partOfNode[i] = -1;
            int partCount = 0;
            for (int start = 0; start < et.Count; start++)
            {
                if (partOfNode[start] >= 0)
                    continue;
                Stack<int> open = new Stack<int>();
                open.Push(start);
                partOfNode[start] = partCount;
                while (open.Count > 0)
                {
                    foreach (int next in et[open.Pop()].xq)
                    {
                        if (partOfNode[next] < 0)
                        {
                            partOfNode[next] = partCount;
                            open.Push(next);
                        }
                    }
                }
                partCount++;
            }
            if (partCount < 2)
                return parts;
            for (int p = 0; p < partCount; p++)
                parts.Add(new QS(mesh, eq));
            foreach (HS face in eu)
            {
                if (face.L.Length > 0)
                    parts[partOfNode[face.L[0]]].L(face.xw);
            }
            foreach (QS part in parts)
                part.M();
            return parts;
        }

        /// <summary>
        /// Whether the faces fail to close: some edge is not shared by exactly two faces, or, with
        /// checkEdges, two faces run along it in the same direction.
        /// </summary>
        public static bool L(MacroMesh mesh, List<MacroSolidSurface> faces, bool checkEdges)
        {
            Dictionary<long, int> directed = new Dictionary<long, int>();
            foreach (MacroSolidSurface face in faces)
            {
                int n = face.indexList.Length;
                for (int i = 0; i < n; i++)
                {
                    int a = face.indexList[i];
                    int b = face.indexList[(i + 1) % n];
                    if (a == b)
                        continue;
                    long key = ((long)a << 32) | (uint)b;
                    int count;
                    directed.TryGetValue(key, out count);
                    directed[key] = count + 1;
                }
            }
            foreach (KeyValuePair<long, int> edge in directed)
            {
                int a = (int)(edge.Key >> 32);
                int b = (int)(edge.Key & 0xffffffff);
                int back;
                directed.TryGetValue(((long)b << 32) | (uint)a, out back);
                if (edge.Value + back != 2)
                    return true;
                if (checkEdges && edge.Value != 1)
                    return true;
            }
            return false;
        }
    }
}
