using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DraraLio;
using DraraLio.Fem2DHeat;
using DraraLio.Fem2DHeat.Plot;
using DraraLio.FemMath;
using Xunit;

namespace DraraLio.Tests
{
    public class HeatConduction2DTests
    {
        // Plane wall, 0.3 m high: 0.2 m of lambda 0.5 (material 1) then 0.1 m of lambda 0.04
        // (material 2); section 1 is the face x = 0, section 2 the face x = 0.3, top and bottom
        // adiabatic.
        const double D1 = 0.2, D2 = 0.1, L1 = 0.5, L2 = 0.04, H = 0.3;

        static Net2D Wall(int topSection = 0)
        {
            return new Net2D(Net2D.Steps(0, 0.025, D1, 0.0125, D1 + D2), Net2D.Steps(0, 0.1, H),
                (x, y) => x < D1 ? 1 : 2,
                (x, y) => x < 1e-9 ? 1 : x > D1 + D2 - 1e-9 ? 2 : y > H - 1e-9 ? topSection : 0);
        }

        // The net file is read by its base name; the file name's suffix is a hidden string, whose
        // stand-in gives the id as text.
        static HeatConduction2D ReadNet(string text, StiffnessMatrixBase.SolverType solver, out bool ok)
        {
            string basePath = Path.Combine(Path.GetTempPath(), "draralio-" + Guid.NewGuid().ToString("N"));
            File.WriteAllText(basePath + "#392", text);
            HeatConduction2D heat = new HeatConduction2D(solver);
            ok = heat.ReadNetFromFile(basePath, true);
            File.Delete(basePath + "#392");
            return heat;
        }

        static double WallTemperature(double x, double q)
        {
            return x <= D1 ? 20 - q * x / L1 : 20 - q * (D1 / L1 + (x - D1) / L2);
        }

        [Theory]
        [InlineData(StiffnessMatrixBase.SolverType.solv_default)]
        [InlineData(StiffnessMatrixBase.SolverType.solv_dynamicLineMatrixCGIte)]
        public void PlaneWallBetweenTwoTemperaturesGivesTheHandResult(StiffnessMatrixBase.SolverType solver)
        {
            Net2D wall = Wall();
            var bc = new Dictionary<int, double[]> { { 1, new[] { 1, 20.0, 0 } }, { 2, new[] { 1, -10.0, 0 } } };
            bool ok;
            HeatConduction2D heat = ReadNet(wall.ToFemFile(new[] { L1, L2 }, bc), solver, out ok);
            Assert.True(ok, heat.Exception?.ToString());
            Assert.True(heat.Solve(), heat.Exception?.ToString());

            double q = 30 / (D1 / L1 + D2 / L2);                  // q = ΔT / ΣR = 10.3448 W/m²
            Assert.Equal(q, heat.HeatFlowPerMeter, 4);
            Assert.Equal(D1 * H + D2 * H, heat.AreaA, 9);
            for (int i = 1; i <= heat.CntNodes; i++)
            {
                FemVector p = heat.Extern_GetCoordinate(i);
                Assert.Equal(WallTemperature(p[1], q), heat.Extern_GetTemperature(i), 4);
            }
            int interfaceNode = heat.Extern_FindNearestNode(D1, 0.1, 1e-6);
            Assert.Equal(20 - q * D1 / L1, heat.Extern_GetTemperature(interfaceNode), 4);   // 15.862 °C
        }

        [Fact]
        public void PlaneWallWithSurfaceResistancesReportsTheFlowOfEachFace()
        {
            // Rsi 0.13 inside (section 1 at 20 °C), Rse 0.04 outside (section 2 at -10 °C).
            Net2D wall = Wall();
            var bc = new Dictionary<int, double[]> { { 1, new[] { 3, 1 / 0.13, 20 } }, { 2, new[] { 3, 1 / 0.04, -10 } } };
            HeatConduction2D heat = new HeatConduction2D(StiffnessMatrixBase.SolverType.solv_default);
            wall.Fill(heat, new[] { L1, L2 }, bc);
            Assert.True(heat.ExternStep005_Solve(), heat.Exception?.ToString());

            double q = 30 / (0.13 + D1 / L1 + D2 / L2 + 0.04);
            List<BoundaryFlowEntry> flows = heat.CalcBoundaryFlowList();
            Assert.Equal(2, flows.Count);
            BoundaryFlowEntry inside = flows.Single(f => f.sec == 1), outside = flows.Single(f => f.sec == 2);
            Assert.Equal(q * H, inside.q, 5);                      // into the wall
            Assert.Equal(-q * H, outside.q, 5);                    // out of it
            Assert.Equal(H, inside.len, 9);
            Assert.Equal(20 - 0.13 * q, inside.minFaceTemp, 4);    // surface temperature
        }

        [Fact]
        public void CornerFlowLiesBetweenTheOneDimensionalBounds()
        {
            // L-shaped corner of a 0.2 m wall (lambda 1), legs 1 m long outside: outer faces
            // x = 0 and y = 0 (section 2, 0 °C), inner faces x = 0.2 and y = 0.2 (section 1,
            // 20 °C), leg ends adiabatic.
            const double d = 0.2, a = 1.0;
            Net2D corner = new Net2D(Net2D.Steps(0, 0.05, a), Net2D.Steps(0, 0.05, a),
                (x, y) => x < d || y < d ? 1 : 0,
                (x, y) => x < 1e-9 || y < 1e-9 ? 2 : (x > a - 1e-9 || y > a - 1e-9) ? 0 : 1);
            var bc = new Dictionary<int, double[]> { { 1, new[] { 3, 1 / 0.13, 20 } }, { 2, new[] { 3, 1 / 0.04, 0 } } };
            HeatConduction2D heat = new HeatConduction2D(StiffnessMatrixBase.SolverType.solv_default);
            corner.Fill(heat, new[] { 1.0 }, bc);
            Assert.True(heat.ExternStep005_Solve(), heat.Exception?.ToString());

            double q1D = 20 / (0.13 + d / 1.0 + 0.04);
            List<BoundaryFlowEntry> flows = heat.CalcBoundaryFlowList();
            double inflow = flows.Single(f => f.sec == 1).q, outflow = flows.Single(f => f.sec == 2).q;
            Assert.Equal(inflow, -outflow, 6);                    // what enters leaves
            Assert.InRange(inflow, q1D * 2 * (a - d), q1D * 2 * a);  // inner lengths < 2D < outer lengths
            // The corner is the weak spot: the coldest inner surface point is the inner corner.
            BoundaryFlowEntry inside = flows.Single(f => f.sec == 1);
            FemVector coldest = heat.Extern_GetCoordinate(inside.minFaceTempNode);
            Assert.Equal(d, coldest[1], 9);
            Assert.Equal(d, coldest[2], 9);
        }

        [Fact]
        public void AFixedTemperatureHoldsWhereAConvectionEdgeListedAfterItMeetsIt()
        {
            // The wall with its top face under convection (section 3): the top corner at x = 0.3
            // lies on a fixed edge listed before that top edge.
            Net2D wall = Wall(3);
            var bc = new Dictionary<int, double[]> { { 1, new[] { 1, 20.0, 0 } }, { 2, new[] { 1, -10.0, 0 } }, { 3, new[] { 3, 1 / 0.13, 20 } } };
            HeatConduction2D heat = new HeatConduction2D(StiffnessMatrixBase.SolverType.solv_default);
            wall.Fill(heat, new[] { L1, L2 }, bc);
            Assert.True(heat.ExternStep005_Solve(), heat.Exception?.ToString());
            for (int i = 1; i <= heat.CntNodes; i++)
            {
                FemVector p = heat.Extern_GetCoordinate(i);
                if (p[1] < 1e-9) Assert.Equal(20, heat.Extern_GetTemperature(i), 6);
                if (p[1] > D1 + D2 - 1e-9) Assert.Equal(-10, heat.Extern_GetTemperature(i), 6);
            }
        }

        [Fact]
        public void ANetFileThatDoesNotParseIsRefused()
        {
            bool ok;
            HeatConduction2D heat = ReadNet("3 1\n1 0.0 0.0\n2 one 0.0\n", StiffnessMatrixBase.SolverType.solv_default, out ok);
            Assert.False(ok);
            Assert.IsType<FormatException>(heat.Exception);
        }

        [Fact]
        public void IsothermsOfTheWallAreStraightAtTheirTemperatures()
        {
            Net2D wall = Wall();
            var bc = new Dictionary<int, double[]> { { 1, new[] { 1, 20.0, 0 } }, { 2, new[] { 1, -10.0, 0 } } };
            HeatConduction2D heat = new HeatConduction2D(StiffnessMatrixBase.SolverType.solv_default);
            wall.Fill(heat, new[] { L1, L2 }, bc);
            Assert.True(heat.ExternStep005_Solve(), heat.Exception?.ToString());
            double q = 30 / (D1 / L1 + D2 / L2);

            PlotElementList plot = heat.GetSolutionToDraw(5f, null);
            Assert.Equal(-10f, plot.minT, 3);
            Assert.Equal(20f, plot.maxT, 3);
            List<float> levels = new List<float>();
            foreach (PlotIsoThermPoly poly in plot.IsoThermList)
            {
                float t = poly.nodes[0].temperature, x = poly.nodes[0].X;
                levels.Add((float)Math.Round(t, 3));
                // One straight vertical line over the whole height, where the wall has that
                // temperature.
                Assert.All(poly.nodes, n => Assert.Equal(x, n.X, 4));
                Assert.All(poly.nodes, n => Assert.Equal(t, n.temperature, 3));
                Assert.Equal(0f, poly.nodes.Min(n => n.Y), 4);
                Assert.Equal((float)H, poly.nodes.Max(n => n.Y), 4);
                Assert.Equal(WallTemperature(x, q), t, 2);
            }
            Assert.Equal(new float[] { -10, -5, 0, 5, 10, 15 }, levels.OrderBy(v => v).ToArray());
        }
    }
}
