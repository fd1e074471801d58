/*
 * Declares a 2D finite-volume heat solver that is set up through numbered steps: add materials,
 * set the x and y grid spacings, assign cells to material IDs with an optional start temperature,
 * add boundaries and mark boundary cells. Step001 and Step004 return ints, and the later steps
 * take matID and boundId integers. Solve takes a solve type from the enum, and results come back
 * as plot elements, cell data and boundary cell pairs.
 */
using System;
using System.Collections.Generic;

using DraraLio.FVM.Topology;
using DraraLio.Fem2DHeat.Plot;
using System.Drawing;

namespace DraraLio.FVM
{
    public enum eIFvmHeat2DSolveType
    {
        nothing = 0,
        steady_iterative = 1,
        unsteady_iterative = 2,
        staedy_tri_diagonal = 3,
        unsteady_tri_diagonal = 4,
    };

    public interface IFvmHeat2D
    {
        int Step001_AddMaterial(IFvmMaterial mat);

        void Step002_SetGrid(double[] gridXDistances, double[] gridYDistances);

        void Step003_SetCell(int i, int j, int matID);
        void Step003_SetCell(int i, int j, int matID, double startTemperature);

        int Step004_AddBoundary(IFvmBoundary boun);

        void Step005_SetBoundaryCell(int i, int j, int boundId);

        PointF GetSize();

        RectangleF GetBox();

        Boolean Solve(eIFvmHeat2DSolveType type);
        Boolean WriteToFile(string name);

        PlotElementList GetSolutionToDraw(float isoThermDistance, float[] fixTemperatures);

        IFvmCellData GetCellData(IFvmEle ele);
        IFvmMaterial GetMaterial(IFvmEle ele);
        List<IFvmEle> CreateEleTable();
        Grid2D Grid {get;}
        
        List<IFvmBCCellPair> GetBoundaryCells();
    }
}
