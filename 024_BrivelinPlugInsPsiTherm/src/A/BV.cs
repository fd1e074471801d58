using System;
using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.PlugIns.PsiTherm.Mesh;

namespace A
{
    /// <summary>
    /// A node of the detail's triangle mesh: its place (M, P; [1] and [2]), the edges that start or
    /// end at it (Edges), its number in the mesh's node list ik (-1: none yet), the zone it lies on
    /// the contour of ih (null for a node inside a zone) and whether it keeps its place ii.
    /// </summary>
    internal class BV
    {
        public double M;
        public double P;
        public List<MeshEdge> Edges = new List<MeshEdge>();
        public object ih;
        public bool ii;
        public int ik = -1;

        public BV(double x, double y)
        {
            M = x;
            P = y;
        }

        public double this[int index]
        {
            get
            {
                if (index == 1)
                {
                    return M;
                }
                if (index == 2)
                {
                    return P;
                }
                throw new IndexOutOfRangeException();
            }
        }

        public void L(MeshEdge edge)
        {
            if (!Edges.Contains(edge))
            {
                Edges.Add(edge);
            }
        }

        public void L(Matrix4 matrix)
        {
            Vector2 point = new Vector2(M, P);
            point.Transform(matrix);
            M = point.x;
            P = point.y;
        }

        public Vector2 L()
        {
            return new Vector2(M, P);
        }

        public bool L(BV node, double tolerance)
        {
            return apm(node) <= tolerance;
        }

        public bool L(Vector2 point, double tolerance)
        {
            double dx = point.x - M;
            double dy = point.y - P;
            return Math.Sqrt(dx * dx + dy * dy) <= tolerance;
        }

        public double apm(BV node)
        {
            double dx = node.M - M;
            double dy = node.P - P;
            return Math.Sqrt(dx * dx + dy * dy);
        }

        /// <summary>The same node: closer than the mesh's node tolerance.</summary>
        public bool apn(BV node)
        {
            return L(node, Mesh2D.mc_tol_node);
        }

        /// <summary>Moves this node onto the place of node.</summary>
        public void apo(BV node)
        {
            M = node.M;
            P = node.P;
        }

        public bool app(Vector2 point)
        {
            return L(point, Mesh2D.mc_tol_node);
        }
    }
}
