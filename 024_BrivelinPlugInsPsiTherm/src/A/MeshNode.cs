using System;
using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.PlugIns.PsiTherm.Mesh;

namespace A
{
    /// <summary>
    /// A node of the detail's triangle mesh: its place (X, Y; [1] and [2]), the edges that start or
    /// end at it (Edges), its number in the mesh's node list Index (-1: none yet), the zone it lies on
    /// the contour of Zone (null for a node inside a zone) and whether it keeps its place IsFixed.
    /// </summary>
    internal class MeshNode
    {
        public double X;
        public double Y;
        public List<MeshEdge> Edges = new List<MeshEdge>();
        public object Zone;
        public bool IsFixed;
        public int Index = -1;

        public MeshNode(double x, double y)
        {
            X = x;
            Y = y;
        }

        public double this[int index]
        {
            get
            {
                if (index == 1)
                {
                    return X;
                }
                if (index == 2)
                {
                    return Y;
                }
                throw new IndexOutOfRangeException();
            }
        }

        public void AddEdge(MeshEdge edge)
        {
            if (!Edges.Contains(edge))
            {
                Edges.Add(edge);
            }
        }

        public void Transform(Matrix4 matrix)
        {
            Vector2 point = new Vector2(X, Y);
            point.Transform(matrix);
            X = point.x;
            Y = point.y;
        }

        public Vector2 ToVector2()
        {
            return new Vector2(X, Y);
        }

        public bool IsNear(MeshNode node, double tolerance)
        {
            return DistanceTo(node) <= tolerance;
        }

        public bool IsNear(Vector2 point, double tolerance)
        {
            double dx = point.x - X;
            double dy = point.y - Y;
            return Math.Sqrt(dx * dx + dy * dy) <= tolerance;
        }

        public double DistanceTo(MeshNode node)
        {
            double dx = node.X - X;
            double dy = node.Y - Y;
            return Math.Sqrt(dx * dx + dy * dy);
        }

        /// <summary>The same node: closer than the mesh's node tolerance.</summary>
        public bool IsSameAs(MeshNode node)
        {
            return IsNear(node, Mesh2D.mc_tol_node);
        }

        /// <summary>Moves this node onto the place of node.</summary>
        public void MoveTo(MeshNode node)
        {
            X = node.X;
            Y = node.Y;
        }

        public bool IsAt(Vector2 point)
        {
            return IsNear(point, Mesh2D.mc_tol_node);
        }
    }
}
