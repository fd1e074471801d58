using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using DraraLio;

namespace DraraLio.Tests
{
    /// <summary>
    /// A test net: square cells of side h on a grid, each split into two triangles; the cells kept
    /// and their material come from a function of the cell centre. Boundary edges get a section
    /// from a function of the edge midpoint (0: adiabatic, left out).
    /// </summary>
    class Net2D
    {
        public List<double[]> Nodes = new List<double[]>();
        public List<int[]> Elements = new List<int[]>();       // n1 n2 n3 material
        public List<int[]> Boundaries = new List<int[]>();     // section n1 n2

        public Net2D(double[] xs, double[] ys, Func<double, double, int> material, Func<double, double, int> section)
        {
            int[,] index = new int[xs.Length, ys.Length];
            Func<int, int, int> node = (i, j) =>
            {
                if (index[i, j] == 0)
                {
                    Nodes.Add(new[] { xs[i], ys[j] });
                    index[i, j] = Nodes.Count;
                }
                return index[i, j];
            };
            Func<int, int, int> cell = (i, j) =>
                i < 0 || j < 0 || i >= xs.Length - 1 || j >= ys.Length - 1 ? 0
                : material((xs[i] + xs[i + 1]) / 2, (ys[j] + ys[j + 1]) / 2);
            for (int i = 0; i < xs.Length - 1; i++)
                for (int j = 0; j < ys.Length - 1; j++)
                {
                    int mat = cell(i, j);
                    if (mat == 0) continue;
                    int a = node(i, j), b = node(i + 1, j), c = node(i + 1, j + 1), d = node(i, j + 1);
                    Elements.Add(new[] { a, b, c, mat });
                    Elements.Add(new[] { a, c, d, mat });
                    // Sides without a kept neighbour are on the boundary.
                    int[][] sides = { new[] { i, j, i + 1, j, 0, -1 }, new[] { i + 1, j, i + 1, j + 1, 1, 0 },
                                      new[] { i + 1, j + 1, i, j + 1, 0, 1 }, new[] { i, j + 1, i, j, -1, 0 } };
                    foreach (int[] s in sides)
                    {
                        if (cell(i + s[4], j + s[5]) != 0) continue;
                        int sec = section((xs[s[0]] + xs[s[2]]) / 2, (ys[s[1]] + ys[s[3]]) / 2);
                        if (sec != 0) Boundaries.Add(new[] { sec, node(s[0], s[1]), node(s[2], s[3]) });
                    }
                }
        }

        public static double[] Steps(params double[] points)
        {
            // points: x0, h0, x1, h1, x2 ... (from x0 in steps h0 up to x1, then h1 up to x2, ...)
            List<double> result = new List<double> { points[0] };
            for (int k = 1; k + 1 < points.Length; k += 2)
            {
                int n = (int)Math.Round((points[k + 1] - points[k - 1]) / points[k]);
                for (int m = 1; m <= n; m++) result.Add(points[k - 1] + (points[k + 1] - points[k - 1]) * m / n);
            }
            return result.ToArray();
        }

        /// <summary>
        /// Fills a solver through its extern steps. bc[section] = { type, value1, value2 }.
        /// </summary>
        public void Fill(HeatConduction2D heat, double[] lambdas, Dictionary<int, double[]> bc)
        {
            heat.ExternStep001_Init(Nodes.Count, Elements.Count, lambdas.Length, Boundaries.Count);
            heat.ExternStep001_InitBoundaryTable();
            for (int i = 0; i < Nodes.Count; i++) heat.ExternStep002_SetNodeCoord(i + 1, Nodes[i][0], Nodes[i][1]);
            for (int i = 0; i < lambdas.Length; i++) heat.ExternStep003_SetMaterial(i + 1, lambdas[i]);
            for (int i = 0; i < Elements.Count; i++)
            {
                int[] e = Elements[i];
                heat.ExternStep004_SetElement(i + 1, e[0], e[1], e[2], e[3], false);
            }
            for (int i = 0; i < Boundaries.Count; i++)
            {
                int[] b = Boundaries[i];
                double[] v = bc[b[0]];
                heat.ExternStep004_SetBoundary(i + 1, b[0], b[1], b[2], (int)v[0], v[1], v[2]);
            }
        }

        /// <summary>
        /// The net as one text file: counts, nodes, elements, boundaries, materials.
        /// </summary>
        public string ToFemFile(double[] lambdas, Dictionary<int, double[]> bc)
        {
            StringBuilder sb = new StringBuilder();
            Action<string, object[]> line = (f, a) => sb.AppendLine(string.Format(CultureInfo.CurrentCulture, f, a));
            sb.AppendLine("# nodes elements");
            line("{0} {1}", new object[] { Nodes.Count, Elements.Count });
            for (int i = 0; i < Nodes.Count; i++) line("{0} {1} {2}", new object[] { i + 1, Nodes[i][0], Nodes[i][1] });
            for (int i = 0; i < Elements.Count; i++)
                line("{0} {1} {2} {3} {4}", new object[] { i + 1, Elements[i][0], Elements[i][1], Elements[i][2], Elements[i][3] });
            line("{0}", new object[] { Boundaries.Count });
            foreach (int[] b in Boundaries)
            {
                double[] v = bc[b[0]];
                line("{0} {1} {2} {3} {4} {5}", new object[] { b[0], b[1], b[2], (int)v[0], v[1], v[2] });
            }
            line("{0}", new object[] { lambdas.Length });
            for (int i = 0; i < lambdas.Length; i++) line("{0} {1}", new object[] { lambdas[i], lambdas[i] });
            return sb.ToString();
        }
    }
}
