/*
 * Writes a solver's model to a text file in fixed sections: a header, the grid divisions, the
 * materials, the material cells, the physical elements and the interface cells. Each section has a
 * banner and a count line, followed by one line per item, numbered from 1. Cells are gathered by
 * walking the solver's row segments and are split into interface cells and all others. While
 * writing, the thread culture is switched and its decimal digits changed, and the caller's culture
 * is restored afterwards. Failure is reported through the return value and the solver's LastError,
 * not by an exception.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using DraraLio.FemMath;
using System.Globalization;

namespace A
{
    /// <summary>
    /// Writes the heat model (grid, materials, elements, interface elements) to a text file.
    /// </summary>
    class HeatFileWriter
    {
        /// <summary>
        /// The solver whose grid, materials, elements and cells are written.
        /// </summary>
        FvmHeatSolver2D m_Solver;

        public HeatFileWriter(FvmHeatSolver2D solver)
        {
            m_Solver = solver;
        }

        /// <summary>
        /// Writes the model to the given file.
        /// </summary>
        /// <returns>true on success</returns>
        public bool Write(string fileName)
        {
            // Saved so that the finally block can restore it whatever happens.
            CultureInfo oldInfo = Thread.CurrentThread.CurrentCulture;
            try
            {
                using (StreamWriter sw = new StreamWriter(fileName))
                {
                    // Set after the file is opened: with the invariant en-us number format,
                    // decimals use a point whatever the user's settings are.
                    Thread.CurrentThread.CurrentCulture = new CultureInfo("en-us", false);

                    //	HDR
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(6138));
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(638));
                    sw.WriteLine(GI.L(6251));
                    sw.WriteLine(GI.L(6364));
                    sw.WriteLine(GI.L(6367));
                    NumberFormatInfo fi = Thread.CurrentThread.CurrentCulture.NumberFormat;
                    // A culture created this way has a writable NumberFormat. NumberDecimalDigits
                    // affects only formats without an explicit precision; the F8 and E17 fields
                    // below keep their own precision.
                    if (!fi.IsReadOnly)
                    {
                        fi.NumberDecimalDigits = 8;
                    }

                    //	GRID
                    StreamWriter b = sw;
                    // Grid X section: a count line, then Ni lines of the form "index distance",
                    // with the 1-based index and the division distance to 8 decimals.
                    b.WriteLine(m_Solver.Grid.Ni.ToString());	// NX The number of X divisions in grid.
                    for (int i = 1; i <= m_Solver.Grid.Ni; i++)
                    {
                        string line = string.Format("{0, 3} {1,20:F8}", i, m_Solver.Grid.DivisonDistancesX[i - 1]);
                        sw.WriteLine(line);
                    }
                    b = sw;
                    b.WriteLine(m_Solver.Grid.Nj.ToString());	// NY The number of Y divisions in grid.
                    for (int i = 1; i <= m_Solver.Grid.Nj; i++)
                    {
                        string line = string.Format("{0, 3} {1,20:F8}", i, m_Solver.Grid.DivisonDistancesY[i - 1]);
                        sw.WriteLine(line);
                    }

                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(6480));
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(6593));

                    //	MAT
                    b = sw;
                    b.WriteLine(m_Solver.Materials.Count.ToString());	// NO The number of Materials.
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(3356));
                    sw.WriteLine(GI.L(6636));
                    sw.WriteLine(GI.L(6749));
                    sw.WriteLine(GI.L(1293));

                    // One line per material, numbered from 1, with the six property values in
                    // exponent form.
                    for (int i = 1; i <= m_Solver.Materials.Count; i++)
                    {
                        HeatMaterial mat = m_Solver.Materials[i - 1];
                        string line = string.Format("{0,12:F0} {1,20:E17} {2,20:E17} {3,20:E17} {4,20:E17} {5,20:E17} {6,20:E17}",
                            i, mat.LambdaX, mat.LambdaY, mat.LambdaZ, mat.Cs, mat.Ps, mat.My);		// LambdaX, LambdaY, LambdaZ, Cs, Ps, MY
                        sw.WriteLine(line);
                    }

                    //	ELE
                    List<HeatCell> eleList = new List<HeatCell>();
                    List<HeatCell> itfList = new List<HeatCell>();
                    // Each block covers cells StartI..EndI in the single row J, so the inner loop
                    // runs once per column.
                    foreach (HeatBlock blk in m_Solver.RowSegments)
                    {
                        for (int i = blk.StartI; i <= blk.EndI; i++)
                        {
                            for (int j = blk.J; j <= blk.J; j++)
                            {
                                // A null cell is not a HeatInterfaceCell, so it lands in eleList.
                                HeatCell ele = m_Solver.GetCell(i, j);
                                if (ele is HeatInterfaceCell)
                                    itfList.Add(ele);
                                else
                                    eleList.Add(ele);
                            }
                        }
                    }

                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(6981));
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(7094));
                    b = sw;
                    b.WriteLine(eleList.Count.ToString());	// Number of elements.
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(7135));
                    sw.WriteLine(GI.L(7248));
                    sw.WriteLine(GI.L(1293));
                    for (int i = 1; i <= eleList.Count; i++)
                    {
                        // Every non-interface cell must be a HeatMaterialCell; otherwise g is
                        // null, the write throws, and the file is left partly written with false
                        // returned.
                        HeatMaterialCell g = eleList[i - 1] as HeatMaterialCell;
                        string line = string.Format("{0,29:F0} {1,12:F0} {2,12:F0} {3,12:F0}",
                            i, g.I, g.J, g.MaterialIndex);	// Number, I, J, Material
                        sw.WriteLine(line);
                    }

                    // Later formats without an explicit precision use 4 decimals.
                    fi = Thread.CurrentThread.CurrentCulture.NumberFormat;
                    if (!fi.IsReadOnly)
                    {
                        fi.NumberDecimalDigits = 4;
                    }
                    //	NODE
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(7356));
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(7469));
                    b = sw;
                    b.WriteLine(m_Solver.PhysicalElements.Count.ToString());	// Number of physical elements.
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(7532));
                    sw.WriteLine(GI.L(7645));
                    sw.WriteLine(GI.L(7740));
                    sw.WriteLine(GI.L(7853));
                    sw.WriteLine(GI.L(1293));

                    for (int i = 1; i <= m_Solver.PhysicalElements.Count; i++)
                    {
                        FvmBoundary item = m_Solver.PhysicalElements[i - 1];
                        // The Kind enum is written as its integer value, and the last field is
                        // always 0.0.
                        string line = string.Format(GI.L(7966),
                            new object[] { i, (int)item.Kind, item.Temperature, item.Conductance, item.HeatFlux, item.Direction.X, item.Direction.Y, 0.0 });
                        sw.WriteLine(line);
                    }

                    //	INTERFACE
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(8087));
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(8182));
                    b = sw;
                    b.WriteLine(itfList.Count.ToString());	// Number of interface elements.
                    sw.WriteLine(GI.L(412));
                    sw.WriteLine(GI.L(8241));
                    sw.WriteLine(GI.L(8354));
                    sw.WriteLine(GI.L(1293));
                    for (int i = 1; i <= itfList.Count; i++)
                    {
                        // Interface cells carry the index of their physical element, not a
                        // material index.
                        HeatInterfaceCell c = itfList[i - 1] as HeatInterfaceCell;
                        string line = string.Format("{0,29:F0} {1,12:F0} {2,12:F0} {3,12:F0}",
                            i, c.I, c.J, c.ElementIndex);	// Number, I, J, Element
                        sw.WriteLine(line);
                    }
                }

                // Reached only after the using block has flushed and closed the file.
                return true;
            }
            catch (Exception ex)
            {
                // Any failure, including failure to open the file, is stored for the caller
                // instead of being rethrown.
                m_Solver.LastError = ex;
                return false;
            }
            finally
            {
                // Runs on success and on failure, so the thread never keeps the temporary culture.
                Thread.CurrentThread.CurrentCulture = oldInfo;
            }
        }
    }
}
