/*
 * Builds a small block mesh in code and writes it as the node, element, material and boundary text
 * files that ReadFromPsiTherm3D takes. It then solves and checks the result against the
 * one-dimensional hand solution. The same grid is meshed either as hexahedra or as tetrahedra.
 * Both element kinds must give the linear temperature field and the flow λ·A·ΔT/d at the two fixed
 * faces.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using DraraLio.Fem3DHeat;
using Xunit;

namespace DraraLio.Tests
{
    public class HeatConduction3DTests
    {
        // Block 0.2 m (x) by 0.5 m by 0.4 m of lambda 0.8: section 1 the face x = 0 at 20 °C,
        // section 2 the face x = 0.2 at -10 °C, the other four faces adiabatic.
        const double D = 0.2, A = 0.5, B = 0.4, Lambda = 0.8;

        [Theory]
        [InlineData(false)]
        [InlineData(true)]
        public void BlockBetweenTwoFixedTemperaturesGivesTheOneDimensionalFlow(bool hexahedra)
        {
            double[] xs = { 0, 0.05, 0.1, 0.15, D }, ys = { 0, 0.25, A }, zs = { 0, 0.2, B };
            // Nodes are numbered from 1, with x varying fastest, then y, then z; with 5 x and 3 y
            // values, node(1, 2, 0) = 1 + 1 + 5·2 = 12.
            Func<int, int, int, int> node = (i, j, k) => 1 + i + xs.Length * (j + ys.Length * k);
            var nodes = new List<string>();
            for (int k = 0; k < zs.Length; k++)
                for (int j = 0; j < ys.Length; j++)
                    for (int i = 0; i < xs.Length; i++)
                        nodes.Add(string.Format(CultureInfo.InvariantCulture, "{0} {1} {2} {3} 0", node(i, j, k), xs[i], ys[j], zs[k]));

            // Each cell is one 8-node hexahedron or six tetrahedra round its diagonal.
            var elements = new List<string>();
            // The eight corner offsets of a cell: the bottom face in order round the cell, then
            // the top face in the same order, as the hexahedron's node list.
            int[][] corners = { new[] { 0, 0, 0 }, new[] { 1, 0, 0 }, new[] { 1, 1, 0 }, new[] { 0, 1, 0 }, new[] { 0, 0, 1 }, new[] { 1, 0, 1 }, new[] { 1, 1, 1 }, new[] { 0, 1, 1 } };
            int[][] axes = { new[] { 0, 1, 2 }, new[] { 0, 2, 1 }, new[] { 1, 0, 2 }, new[] { 1, 2, 0 }, new[] { 2, 0, 1 }, new[] { 2, 1, 0 } };
            // 4 × 2 × 2 = 16 cells give 16 hexahedra or 96 tetrahedra.
            for (int i = 0; i < xs.Length - 1; i++)
                for (int j = 0; j < ys.Length - 1; j++)
                    for (int k = 0; k < zs.Length - 1; k++)
                    {
                        if (hexahedra)
                        {
                            elements.Add((elements.Count + 1) + " 2 1 " + string.Join(" ", corners.Select(c => node(i + c[0], j + c[1], k + c[2]))));
                            continue;
                        }
                        // Each axis order is one path from corner (i, j, k) to the opposite corner
                        // (i+1, j+1, k+1), stepping one axis at a time. The four nodes on a path
                        // form a tetrahedron, and the six orders fill the cell without overlap.
                        foreach (int[] a in axes)
                        {
                            int[] p = { i, j, k };
                            var tet = new List<int> { node(p[0], p[1], p[2]) };
                            foreach (int axis in a)
                            {
                                p[axis]++;
                                tet.Add(node(p[0], p[1], p[2]));
                            }
                            elements.Add((elements.Count + 1) + " 1 " + string.Join(" ", tet) + " 0 0 0 0");
                        }
                    }

            // Only the faces at x = 0 (section 1) and at the last x (section 2) get entries; the
            // four other sides have none and stay adiabatic.
            var faces = new List<string>();
            for (int j = 0; j < ys.Length - 1; j++)
                for (int k = 0; k < zs.Length - 1; k++)
                    foreach (int i in new[] { 0, xs.Length - 1 })
                    {
                        int sec = i == 0 ? 1 : 2;
                        // Each face quad is split along its diagonal from (j, k) to (j+1, k+1)
                        // into two triangles. The 2 × 2 quads on each of the two faces give 8
                        // triangles per section, 16 in all.
                        faces.Add(string.Format("{0} {1} {2} {3} {4}", faces.Count + 1, sec, node(i, j, k), node(i, j + 1, k), node(i, j + 1, k + 1)));
                        faces.Add(string.Format("{0} {1} {2} {3} {4}", faces.Count + 1, sec, node(i, j, k), node(i, j + 1, k + 1), node(i, j, k + 1)));
                    }

            string dir = Path.Combine(Path.GetTempPath(), "draralio3d-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // The fifth path, results, is passed to the reader but not written here.
            string[] files = new[] { "nodes", "elements", "materials", "boundaries", "results" }.Select(f => Path.Combine(dir, f)).ToArray();
            File.WriteAllText(files[0], "# nodes\n" + nodes.Count + "\n" + string.Join("\n", nodes));
            File.WriteAllText(files[1], elements.Count + "\n" + string.Join("\n", elements));
            File.WriteAllText(files[2], "1\n1 0.8 0.8 0.8 block");
            // The file lists the two sections, carrying the 20 and -10 of the header, then the
            // triangles, each tagged with its section.
            File.WriteAllText(files[3], "2\n1 1 20 0\n2 1 -10 0\n" + faces.Count + "\n" + string.Join("\n", faces));

            HeatConduction3D heat = new HeatConduction3D(null, null);
            Assert.True(heat.ReadFromPsiTherm3D(files), heat.Excepion?.ToString());
            Assert.True(heat.Solve(), heat.Excepion?.ToString());

            // Linear and trilinear elements both reproduce a linear field exactly, so every node
            // must match 20 − 30·x/D to 6 places; at x = 0.05 that gives 12.5 °C.
            for (int i = 0; i < xs.Length; i++)
                for (int j = 0; j < ys.Length; j++)
                    for (int k = 0; k < zs.Length; k++)
                        Assert.Equal(20 - 30 * xs[i] / D, heat.GetTemperature(node(i, j, k)), 6);

            // 0.8 · 0.5 · 0.4 · 30 / 0.2 = 24.
            double q = Lambda * A * B * 30 / D;                    // q = λ·A·ΔT/d = 24 W
            Assert.Equal(2, heat.CntBoundarySections);
            BoundaryFlowEntry3D warm = heat.GetBoundaryFlowEntry3D(1), cold = heat.GetBoundaryFlowEntry3D(2);
            // The warm face's flow is positive, into the block, and the cold face's flow is the
            // same amount negative, so what enters leaves.
            Assert.Equal(q, warm.q, 6);
            Assert.Equal(-q, cold.q, 6);
            // The warm section covers the whole face, 0.5 · 0.4 = 0.2 m².
            Assert.Equal(A * B, warm.area, 9);
            Assert.Equal(-10, cold.tem, 9);
            Directory.Delete(dir, true);
        }
    }
}
