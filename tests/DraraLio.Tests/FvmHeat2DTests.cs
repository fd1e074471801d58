using System;
using DraraLio.FVM;
using Xunit;

namespace DraraLio.Tests
{
    // The FVM solver and its material and boundary are internal: they are made the way a loader
    // makes them, by reflection, and used through their public interfaces.
    public class FvmHeat2DTests
    {
        static T Make<T>(string type)
        {
            return (T)Activator.CreateInstance(Type.GetType(type + ", DraraLio"), true);
        }

        [Fact]
        public void PlaneWallOfCellsGivesTheHandTemperatures()
        {
            // One row: a boundary cell at 20 °C, 10 cells of 0.02 m (lambda 0.5, then 0.04 from
            // x = 0.1), a boundary cell at -10 °C.
            IFvmHeat2D fvm = (IFvmHeat2D)Type.GetType("A.FvmHeatSolver2D, DraraLio").GetMethod("Create").Invoke(null, null);
            IFvmMaterial m1 = Make<IFvmMaterial>("A.HeatMaterial"), m2 = Make<IFvmMaterial>("A.HeatMaterial");
            m1.LambdaX = m1.LambdaY = 0.5;
            m2.LambdaX = m2.LambdaY = 0.04;
            int id1 = fvm.Step001_AddMaterial(m1), id2 = fvm.Step001_AddMaterial(m2);
            double[] xs = new double[13];
            xs[1] = 0.01;
            for (int i = 2; i < 13; i++) xs[i] = xs[1] + (i - 1) * 0.02;
            xs[12] = xs[11] + 0.01;
            fvm.Step002_SetGrid(xs, new[] { 0.0, 0.3 });
            for (int i = 2; i <= 11; i++) fvm.Step003_SetCell(i, 1, i <= 6 ? id1 : id2);
            IFvmBoundary warm = Make<IFvmBoundary>("A.FvmBoundary"), cold = Make<IFvmBoundary>("A.FvmBoundary");
            warm.SetAsRobin(20, 0);
            cold.SetAsRobin(-10, 0);
            fvm.Step005_SetBoundaryCell(1, 1, fvm.Step004_AddBoundary(warm));
            fvm.Step005_SetBoundaryCell(12, 1, fvm.Step004_AddBoundary(cold));
            Assert.True(fvm.Solve(eIFvmHeat2DSolveType.staedy_tri_diagonal));

            var plot = fvm.GetSolutionToDraw(0, null);
            Assert.Equal(12, plot.EleList.Count);
            float first = plot.EleList[1].nodes[0].temperature, last = plot.EleList[10].nodes[0].temperature;
            double q = 30 / (0.1 / 0.5 + 0.1 / 0.04);
            Assert.Equal(20 - q * 0.01 / 0.5, first, 2);
            Assert.Equal(-10 + q * 0.01 / 0.04, last, 2);
        }
    }
}
