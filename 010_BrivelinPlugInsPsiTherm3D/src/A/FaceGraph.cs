using System;
using System.Collections.Generic;

using Brivelin.PlugIns.PsiTherm3D.Mesh;

namespace A
{
    /// <summary>
    /// The face graph of a macro element that is cut up into tetrahedra: its nodes (Nodes), each with
    /// its neighbours along the face edges, and its faces (Faces) by node position in Nodes. With
    /// checkEdges (CheckEdges) the nodes on a corner or border of the element are marked (OnEdge).
    /// </summary>
    internal class FaceGraph
    {
        // the node types of MeshNode.type that lie on an edge of the element (MacroBaseEle's
        // NodeOnCorner and NodeOnBorder)
        private const int NodeOnEdge = 8 | 16;

        /// <summary>
        /// A node of the graph: MeshIndex is its index in the mesh's coords, Position its own position in Nodes, Neighbours
        /// the positions in Nodes of its neighbours, OnEdge whether it lies on a corner or border of the
        /// element.
        /// </summary>
        internal class GraphNode
        {
            public int MeshIndex;
            public int Position;
            public List<int> Neighbours = new List<int>();
            public bool OnEdge;
        }

        /// <summary>
        /// A face of the graph: Face the mesh face, NodePositions the positions in Nodes of its nodes in face order.
        /// </summary>
        internal class GraphFace
        {
            public MacroSolidSurface Face;
            public int[] NodePositions;
        }

        private MacroMesh mesh;
        private Dictionary<int, int> positions = new Dictionary<int, int>();

        public bool CheckEdges;
        public List<GraphNode> Nodes = new List<GraphNode>();
        public List<GraphFace> Faces = new List<GraphFace>();

        public FaceGraph(MacroMesh mesh, bool checkEdges)
        {
            this.mesh = mesh;
            this.CheckEdges = checkEdges;
        }

        /// <summary>
        /// Adds a face; its nodes join the graph when they are new.
        /// </summary>
        public void AddFace(MacroSolidSurface face)
        {
            GraphFace hs = new GraphFace();
            hs.Face = face;
            hs.NodePositions = new int[face.indexList.Length];
            for (int i = 0; i < face.indexList.Length; i++)
            {
                int index = face.indexList[i];
                int pos;
                if (!positions.TryGetValue(index, out pos))
                {
                    GraphNode node = new GraphNode();
                    node.MeshIndex = index;
                    pos = Nodes.Count;
                    node.Position = pos;
                    Nodes.Add(node);
                    positions.Add(index, pos);
                }
                hs.NodePositions[i] = pos;
            }
            Faces.Add(hs);
        }

        /// <summary>
        /// Drops the faces with fewer than three nodes: they span no triangle.
        /// </summary>
        public void DropDegenerateFaces()
        {
            Faces.RemoveAll(delegate (GraphFace face) { return face.NodePositions.Length < 3; });
        }

        /// <summary>
        /// Links each node to its neighbours along the face edges and, with CheckEdges, marks the nodes on
        /// a corner or border of the element.
        /// </summary>
        public void LinkNodes()
        {
            foreach (GraphNode node in Nodes)
            {
                node.Neighbours.Clear();
                node.OnEdge = CheckEdges && (mesh.coords[node.MeshIndex].type & NodeOnEdge) != 0;
            }
            foreach (GraphFace face in Faces)
            {
                for (int i = 0; i < face.NodePositions.Length; i++)
                {
                    int a = face.NodePositions[i];
                    int b = face.NodePositions[(i + 1) % face.NodePositions.Length];
                    if (a == b)
                        continue;
                    if (!Nodes[a].Neighbours.Contains(b))
                        Nodes[a].Neighbours.Add(b);
                    if (!Nodes[b].Neighbours.Contains(a))
                        Nodes[b].Neighbours.Add(a);
                }
            }
        }

        /// <summary>
        /// The separate parts of the graph (faces joined through shared nodes), each a graph of
        /// its own; empty when the graph is one part.
        /// </summary>
        public List<FaceGraph> SplitParts()
        {
            List<FaceGraph> parts = new List<FaceGraph>();
            int[] partOfNode = new int[Nodes.Count];
            for (int i = 0; i < partOfNode.Length; i++)
                partOfNode[i] = -1;
            int partCount = 0;
            for (int start = 0; start < Nodes.Count; start++)
            {
                if (partOfNode[start] >= 0)
                    continue;
                Stack<int> open = new Stack<int>();
                open.Push(start);
                partOfNode[start] = partCount;
                while (open.Count > 0)
                {
                    foreach (int next in Nodes[open.Pop()].Neighbours)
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
                parts.Add(new FaceGraph(mesh, CheckEdges));
            foreach (GraphFace face in Faces)
            {
                if (face.NodePositions.Length > 0)
                    parts[partOfNode[face.NodePositions[0]]].AddFace(face.Face);
            }
            foreach (FaceGraph part in parts)
                part.LinkNodes();
            return parts;
        }

        /// <summary>
        /// Whether the faces fail to close: some edge is not shared by exactly two faces, or, with
        /// checkEdges, two faces run along it in the same direction.
        /// </summary>
        public static bool FailsToClose(MacroMesh mesh, List<MacroSolidSurface> faces, bool checkEdges)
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
