/*
 * Solves two-dimensional heat conduction by a finite-volume balance on a rectangular grid of
 * material and boundary cells. Setup goes through the Step methods: materials and boundaries are
 * appended to lists, cells store their 1-based positions in those lists, the grid is created, and
 * then cells are placed. Solve splits the grid into row and column runs of filled cells and
 * prepares each cell through GenTopNodes. It then either marches an explicit update over the runs
 * or alternates tridiagonal solves along rows and columns until the field stops changing. The
 * resulting Temperature values feed the plot list, and the boundary cell pairs are built from the
 * same runs.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DraraLio.FVM;
using DraraLio.FVM.Topology;
using DraraLio.Fem2DHeat.Plot;


namespace A
{
    /// <summary>
    /// Finite-volume heat solver on a rectangular grid. Cells are addressed 1-based as (i, j) with
    /// i along x and j along y, and stored 0-based in grid.m_Cells. Material cells are HeatMaterialCell and boundary
    /// cells are HeatInterfaceCell. Call the Step00x methods in order before Solve.
    /// </summary>
    internal class FvmHeatSolver2D : HeatSolver2D, IFvmHeat2D
    {
        /// <summary>
        /// The cell grid that every lookup reads. Step002_SetGrid or the Grid setter replaces it,
        /// and every cell placed before that is lost with it, so cells must be set after the grid.
        /// </summary>
        private Grid2D grid;

        /// <summary>
        /// Maximal runs of filled cells along x, one HeatBlock per run. StartI..EndI are the x
        /// indices and J is the row's y index. PartitioningIntoCells rebuilds them from scratch, so
        /// they show the grid only as it was at its last call.
        /// </summary>
        private List<HeatBlock> rowSegments = new List<HeatBlock>();
        /// <summary>
        /// Runs along y are built the same way, but here StartI..EndI are y indices and J holds the
        /// column's x index. That is why column code calls GetCell(column.J, y).
        /// </summary>
        private List<HeatBlock> columnSegments = new List<HeatBlock>();

        internal List<HeatBlock> RowSegments
        {
            get { return rowSegments; }
        }

        internal List<HeatBlock> ColumnSegments
        {
            get { return columnSegments; }
        }

        /// <summary>
        /// Returns null for any index outside 1..m_CellCountI by 1..m_CellCountJ, so neighbour lookups at the grid edge
        /// give null instead of throwing. Empty grid slots are also null.
        /// </summary>
        internal HeatCell GetCell(int i, int j)
        {
            // Example: GetCell(0, 3) and GetCell(m_CellCountI + 1, 3) return null, while
            // GetCell(1, 1) reads slot [0, 0].
            if (i < 1)
            {
                return null;
            }
            if (j < 1)
            {
                return null;
            }
            if (i > this.grid.m_CellCountI)
            {
                return null;
            }
            if (j > this.grid.m_CellCountJ)
            {
                return null;
            }
            return this.grid.m_Cells[i - 1, j - 1];
        }

        /// <summary>
        /// Cell width is the gap between the two x division positions that bound column I, so
        /// m_DivX is read as positions, not widths. Example: m_DivX {0, 0.2, 0.5} gives cell I = 2
        /// a width of 0.3.
        /// </summary>
        internal double GetWidth(HeatCell cell)
        {
            return this.grid.m_DivX[cell.I] - this.grid.m_DivX[cell.I - 1];
        }

        /// <summary>
        /// Same rule along y: the height of row J is m_DivY[J] minus m_DivY[J - 1], so every cell
        /// in one row has the same height.
        /// </summary>
        internal double GetHeight(HeatCell cell)
        {
            return this.grid.m_DivY[cell.J] - this.grid.m_DivY[cell.J - 1];
        }

        /// <summary>
        /// Computes the next temperature NextTemperature of every material cell from the current temperatures
        /// Temperature, without changing Temperature. Every cell therefore sees the same old field. Writing Temperature here
        /// would mix old and new values within one sweep.
        /// </summary>
        private void ExplicitStep(double factor)
        {
            // Walks only the row runs, so only cells that lie in some run are visited. West and
            // south fluxes are signed as inflow and east and north fluxes as outflow, and the
            // balance at the end subtracts the outflows.
            foreach (HeatBlock row in this.rowSegments)
            {
                for (int x = row.StartI; x <= row.EndI; x++)
                {
                    int y = row.J;
                    double westFlux = 0d;
                    double eastFlux = 0d;
                    double southFlux = 0d;
                    double northFlux = 0d;
                    HeatMaterialCell cell = this.GetCell(x, y) as HeatMaterialCell;
                    HeatCell west = this.GetCell(x - 1, y);
                    HeatCell east = this.GetCell(x + 1, y);
                    HeatCell south = this.GetCell(x, y - 1);
                    HeatCell north = this.GetCell(x, y + 1);
                    // Non-material cells get no update. Only HeatMaterialCell carries the half-resistances HalfResistanceX
                    // and HalfResistanceY used below.
                    if (cell != null)
                    {
                        // Width is the face length for the south and north fluxes, and height is
                        // the face length for the west and east ones.
                        double width = this.GetWidth(cell);
                        double height = this.GetHeight(cell);

                        if (west is HeatMaterialCell)
                        {
                            // Two half-cell resistances in series, times face length, times
                            // temperature difference. Example: HalfResistanceX 0.1 and 0.3, height 0.5,
                            // difference 4 give 1/0.4 * 0.5 * 4 = 5.
                            westFlux = 1d / (cell.HalfResistanceX + ((HeatMaterialCell)west).HalfResistanceX) * height * (west.Temperature - cell.Temperature);
                        }
                        else if (west != null)
                        {
                            // A neighbour that is neither material nor null is taken as a
                            // boundary. Its FvmBoundary comes from the neighbour's 1-based
                            // ElementIndex into PhysicalElements.
                            FvmBoundary bc = this.GetCellBoundary(west as HeatInterfaceCell);
                            // FvmBoundaryKind.FixedTemperature uses bc.Temperature as a fixed face temperature with only the cell's own
                            // half resistance. FvmBoundaryKind.HeatFlux imposes the flux HeatFlux directly. FvmBoundaryKind.Convection adds a
                            // surface resistance 1/bc.Conductance in series for convection. Any other kind is
                            // adiabatic.
                            if (bc.Kind == FvmBoundaryKind.FixedTemperature)
                            {
                                westFlux = 1d / cell.HalfResistanceX * height * (bc.Temperature - cell.Temperature);
                            }
                            else if (bc.Kind == FvmBoundaryKind.HeatFlux)
                            {
                                // A positive HeatFlux always means heat entering the cell. Here it
                                // is added as inflow. On the east and north sides it is negated
                                // and then subtracted, which gives the same sign.
                                westFlux = bc.HeatFlux * height;
                            }
                            else if (bc.Kind == FvmBoundaryKind.Convection)
                            {
                                // Convection: surface resistance 1/bc.Conductance in series with the cell half
                                // resistance HalfResistanceX. Example: bc.Conductance 10, HalfResistanceX 0.1, height 1, bc.Temperature - Temperature = 20
                                // give 1/0.2 * 20 = 100.
                                westFlux = 1d / (1d / bc.Conductance + cell.HalfResistanceX) * height * (bc.Temperature - cell.Temperature);
                            }
                            else
                            {
                                westFlux = 0d;
                            }
                        }

                        if (east is HeatMaterialCell)
                        {
                            // East flux counts heat leaving the cell, so the difference is cell
                            // minus neighbour, and the balance later subtracts it.
                            eastFlux = 1d / (cell.HalfResistanceX + ((HeatMaterialCell)east).HalfResistanceX) * height * (cell.Temperature - east.Temperature);
                        }
                        else if (east != null)
                        {
                            FvmBoundary bc = this.GetCellBoundary(east as HeatInterfaceCell);
                            if (bc.Kind == FvmBoundaryKind.FixedTemperature)
                            {
                                eastFlux = 1d / cell.HalfResistanceX * height * (cell.Temperature - bc.Temperature);
                            }
                            else if (bc.Kind == FvmBoundaryKind.HeatFlux)
                            {
                                // Negated because eastFlux is an outflow. With HeatFlux 3 and
                                // height 2, eastFlux is -6 and the balance gains +6.
                                eastFlux = -bc.HeatFlux * height;
                            }
                            else if (bc.Kind == FvmBoundaryKind.Convection)
                            {
                                eastFlux = 1d / (cell.HalfResistanceX + 1d / bc.Conductance) * height * (cell.Temperature - bc.Temperature);
                            }
                            else
                            {
                                eastFlux = 0d;
                            }
                        }

                        if (south is HeatMaterialCell)
                        {
                            // Vertical faces use HalfResistanceY and the cell width as face
                            // length. South is an inflow, like west.
                            southFlux = 1d / (cell.HalfResistanceY + ((HeatMaterialCell)south).HalfResistanceY) * width * (south.Temperature - cell.Temperature);
                        }
                        else if (south != null)
                        {
                            FvmBoundary bc = this.GetCellBoundary(south as HeatInterfaceCell);
                            if (bc.Kind == FvmBoundaryKind.FixedTemperature)
                            {
                                southFlux = 1d / cell.HalfResistanceY * width * (bc.Temperature - cell.Temperature);
                            }
                            else if (bc.Kind == FvmBoundaryKind.HeatFlux)
                            {
                                southFlux = bc.HeatFlux * width;
                            }
                            else if (bc.Kind == FvmBoundaryKind.Convection)
                            {
                                southFlux = 1d / (1d / bc.Conductance + cell.HalfResistanceY) * width * (bc.Temperature - cell.Temperature);
                            }
                            else
                            {
                                southFlux = 0d;
                            }
                        }

                        if (north is HeatMaterialCell)
                        {
                            // North mirrors east: it is an outflow, so the difference is cell
                            // minus neighbour.
                            northFlux = 1d / (cell.HalfResistanceY + ((HeatMaterialCell)north).HalfResistanceY) * width * (cell.Temperature - north.Temperature);
                        }
                        else if (north != null)
                        {
                            FvmBoundary bc = this.GetCellBoundary(north as HeatInterfaceCell);
                            if (bc.Kind == FvmBoundaryKind.FixedTemperature)
                            {
                                northFlux = 1d / cell.HalfResistanceY * width * (cell.Temperature - bc.Temperature);
                            }
                            else if (bc.Kind == FvmBoundaryKind.HeatFlux)
                            {
                                northFlux = -bc.HeatFlux * width;
                            }
                            else if (bc.Kind == FvmBoundaryKind.Convection)
                            {
                                northFlux = 1d / (cell.HalfResistanceY + 1d / bc.Conductance) * width * (cell.Temperature - bc.Temperature);
                            }
                            else
                            {
                                northFlux = 0d;
                            }
                        }

                        // Net inflow times factor, divided by TransientCoefficient below, gives the temperature
                        // change. TransientCoefficient acts as the cell's heat capacity. A factor that is too large
                        // can make the explicit scheme oscillate.
                        double delta = (westFlux + southFlux - eastFlux - northFlux) * factor;
                        // Worked numbers: fluxes west 5, east 1, south 0 and north 2 with factor 1
                        // give delta 2. TransientCoefficient 40 turns that into a rise of 0.05 in
                        // NextTemperature.
                        cell.NextTemperature = cell.Temperature + delta / cell.TransientCoefficient;
                    }
                }
            }
        }

        /// <summary>
        /// Runs exactly one explicit step, then copies the new temperatures into Temperature. Useful for
        /// watching a transient step by step.
        /// </summary>
        internal bool SolveExplicitStep()
        {
            for (int step = 0; step < 1; step++)
            {
                this.ExplicitStep(1d);
                // The commit walks the same row runs with the same cast as ExplicitStep, so each
                // cell updated there is copied. Cells outside the runs keep their Temperature.
                foreach (HeatBlock row in this.rowSegments)
                {
                    for (int x = row.StartI; x <= row.EndI; x++)
                    {
                        HeatMaterialCell cell = this.GetCell(x, row.J) as HeatMaterialCell;
                        if (cell != null)
                        {
                            cell.Temperature = cell.NextTemperature;
                        }
                    }
                }
            }
            // Returns true on every path that finishes. Failures show up only as exceptions, which
            // Solve turns into false.
            return true;
        }

        /// <summary>
        /// Marches a fixed 10001 explicit steps (step 0 through 10000) with no convergence test.
        /// The result is whatever state the transient reaches after that count.
        /// </summary>
        internal bool SolveExplicit()
        {
            // The copy from NextTemperature to Temperature must follow each full ExplicitStep so that all cells advance
            // from the same time level.
            for (int step = 0; step <= 10000; step++)
            {
                // The factor stays 1 for every step, so each step's size depends only on each
                // cell's TransientCoefficient.
                double factor = 1d;
                this.ExplicitStep(factor);
                foreach (HeatBlock row in this.rowSegments)
                {
                    for (int x = row.StartI; x <= row.EndI; x++)
                    {
                        HeatMaterialCell cell = this.GetCell(x, row.J) as HeatMaterialCell;
                        if (cell != null)
                        {
                            cell.Temperature = cell.NextTemperature;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// ADI-style iteration through the TridiagonalSolver solver: a row sweep, then a column sweep. It stops
        /// when the largest per-iteration change falls below tolerance or after maxIterations.
        /// </summary>
        internal bool SolveAdiWithSolver(double timeStep)
        {
            if (this.rowSegments.Count < 4)
            {
                foreach (HeatBlock row in this.rowSegments)
                {
                    this.BuildRowSystem(0d, row);
                }
                foreach (HeatBlock row in this.rowSegments)
                {
                    TridiagonalSolver solver = new TridiagonalSolver(this.grid.Ni);
                    int count = row.EndI - row.StartI + 1;
                    if (count >= 3)
                    {
                        solver.Reset(count);
                        this.FillRowCoefficients(row, 0d, solver.Matrix.Lower, solver.Matrix.Diagonal, solver.Matrix.Upper, solver.Rhs);
                        solver.Solve();
                    }
                }
            }

            timeStep = 1e+07;
            // Iteration starts at 1 and is raised before each pass, so with maxIterations 1000 the
            // loop runs at most 999 passes. maxDelta is seeded at 1e+09 so the first pass always
            // runs. The loop stops early once maxDelta drops to 1e-06 or below.
            int maxIterations = 1000;
            double maxDelta = 1e+09;
            double tolerance = 1e-06;
            int iteration = 1;

            // NextTemperature is seeded from Temperature before iterating.
            foreach (HeatBlock row in this.rowSegments)
            {
                for (int x = row.StartI; x <= row.EndI; x++)
                {
                    // Relies on rowSegments already built by PartitioningIntoCells. Run cells are
                    // non-null, so GetCell does not return null here.
                    this.GetCell(x, row.J).NextTemperature = this.GetCell(x, row.J).Temperature;
                }
            }

            while (maxDelta > tolerance && iteration < maxIterations)
            {
                iteration++;
                // FillRowCoefficients adds onto the matrix arrays with +=. The Reset(count) before
                // each fill therefore has to leave them zeroed, or coefficients from the previous
                // run would pile up.
                TridiagonalSolver solver = new TridiagonalSolver(this.grid.Ni);
                foreach (HeatBlock row in this.rowSegments)
                {
                    int count = row.EndI - row.StartI + 1;
                    if (count >= 3)
                    {
                        solver.Reset(count);
                        this.FillRowCoefficients(row, timeStep, solver.Matrix.Lower, solver.Matrix.Diagonal, solver.Matrix.Upper, solver.Rhs);
                        solver.Solve();
                        // Solution[k] belongs to the k-th cell of the run, at x = StartI + k.
                        // Results go into PreviousTemperature so that Temperature still holds the
                        // old field for the convergence check.
                        for (int x = row.StartI, k = 0; x <= row.EndI; x++, k++)
                        {
                            this.GetCell(x, row.J).PreviousTemperature = solver.Solution[k];
                        }
                    }
                }

                // The column sweep builds its equations from Temperature, which the row sweep has
                // not touched, so both sweeps start from the same old field. Where a cell is
                // solved on both a row and a column, the column result overwrites the row result
                // in PreviousTemperature.
                solver = new TridiagonalSolver(this.grid.Nj);
                foreach (HeatBlock column in this.columnSegments)
                {
                    int count = column.EndI - column.StartI + 1;
                    if (count >= 3)
                    {
                        solver.Reset(count);
                        this.FillColumnCoefficients(column, timeStep, solver.Matrix.Lower, solver.Matrix.Diagonal, solver.Matrix.Upper, solver.Rhs);
                        solver.Solve();
                        // For a column run, k counts up the y range StartI..EndI at the fixed x =
                        // column.J.
                        for (int y = column.StartI, k = 0; y <= column.EndI; y++, k++)
                        {
                            this.GetCell(column.J, y).PreviousTemperature = solver.Solution[k];
                        }
                    }
                }

                // Convergence measure: the largest absolute change of PreviousTemperature against the previous Temperature
                // over all cells in row segments.
                maxDelta = 0d;
                foreach (HeatBlock row in this.rowSegments)
                {
                    for (int x = row.StartI; x <= row.EndI; x++)
                    {
                        HeatCell cell = this.GetCell(x, row.J);
                        maxDelta = Math.Max(maxDelta, Math.Abs(cell.PreviousTemperature - cell.Temperature));
                    }
                }

                // Temperature takes the new values only after maxDelta is measured, since the measurement
                // needs the old Temperature.
                foreach (HeatBlock row in this.rowSegments)
                {
                    for (int x = row.StartI; x <= row.EndI; x++)
                    {
                        HeatCell cell = this.GetCell(x, row.J);
                        cell.Temperature = cell.PreviousTemperature;
                    }
                }
            }
            // Returns true whether the loop converged or hit the iteration cap, so callers cannot
            // tell the two apart.
            return true;
        }

        /// <summary>
        /// ADI iteration with the in-place tridiagonal routine TridiagonalMatrix.SolveThomas. Each iteration solves every
        /// row, commits the result to Temperature, then solves every column. Segments shorter than three
        /// cells, or with no material cell, are skipped.
        /// </summary>
        internal bool SolveAdi(double timeStep)
        {
            if (this.rowSegments.Count < 4)
            {
                foreach (HeatBlock row in this.rowSegments)
                {
                    this.BuildRowSystem(0d, row);
                }
                foreach (HeatBlock row in this.rowSegments)
                {
                    TridiagonalSolver solver = new TridiagonalSolver(this.grid.Ni);
                    int count = row.EndI - row.StartI + 1;
                    if (count >= 3)
                    {
                        solver.Reset(count);
                        this.FillRowCoefficients(row, 0d, solver.Matrix.Lower, solver.Matrix.Diagonal, solver.Matrix.Upper, solver.Rhs);
                        solver.Solve();
                    }
                }
            }

            timeStep = 100d;
            // Each sweep takes the cells across its lines at their last values, so the field
            // settles over more iterations than a single sweep direction needs.
            int maxIterations = 100000;
            // maxDelta starts large so the first pass always runs. The loop ends when a full
            // row-plus-column pass moves no cell by more than 0.0001, or after 99999 passes,
            // because iteration starts at 1 and is raised before each pass.
            double maxDelta = 1e+09;
            double tolerance = 0.0001;
            int iteration = 1;
            // The scratch arrays are sized for the longer grid direction and reused for every
            // line. FillLineCoefficients overwrites the first count entries of each array, so no
            // clearing is needed between lines, but count must not exceed this size.
            int size = Math.Max(this.grid.Ni, this.grid.Nj);
            double[] diagonal = new double[size];
            double[] lower = new double[size];
            double[] upper = new double[size];
            // south and north hold the along-column couplings. The y sweep passes them to
            // SolveThomas in place of lower and upper.
            double[] south = new double[size];
            double[] north = new double[size];
            double[] rhsX = new double[size];
            double[] rhsY = new double[size];
            double[] resultX = new double[size];
            double[] resultY = new double[size];

            foreach (HeatBlock row in this.rowSegments)
            {
                for (int x = row.StartI; x <= row.EndI; x++)
                {
                    // PreviousTemperature holds the previous iteration's result and is the reference for maxDelta.
                    this.GetCell(x, row.J).PreviousTemperature = this.GetCell(x, row.J).Temperature;
                }
            }

            while (maxDelta > tolerance && iteration < maxIterations)
            {
                int count = 0;
                iteration++;

                foreach (HeatBlock row in this.rowSegments)
                {
                    // count comes back from FillLineCoefficients as the run length. A false return
                    // (fewer than three cells, or no material cell) leaves the row unsolved, and
                    // its cells' NextTemperature stays as it was.
                    if (this.FillLineCoefficients('x', row, timeStep, diagonal, lower, upper, south, north, rhsX, out count))
                    {
                        // Results are read back from resultX, where the k-th entry belongs to x =
                        // StartI + k.
                        TridiagonalMatrix.SolveThomas(count, lower, diagonal, upper, rhsX, resultX);
                        for (int x = row.StartI, k = 0; x <= row.EndI; x++, k++)
                        {
                            this.GetCell(x, row.J).NextTemperature = resultX[k];
                        }
                    }
                }

                // Row results are committed to Temperature before the column sweep, so the column
                // equations' right-hand side uses the row-updated field.
                foreach (HeatBlock row in this.rowSegments)
                {
                    for (int x = row.StartI; x <= row.EndI; x++)
                    {
                        HeatCell cell = this.GetCell(x, row.J);
                        cell.Temperature = cell.NextTemperature;
                    }
                }

                foreach (HeatBlock column in this.columnSegments)
                {
                    if (this.FillLineCoefficients('y', column, timeStep, diagonal, lower, upper, south, north, rhsY, out count))
                    {
                        // The y sweep passes south and north as the off-diagonals. For a y line
                        // these hold the below and above couplings, while lower and upper were
                        // filled from the x neighbours.
                        TridiagonalMatrix.SolveThomas(count, south, diagonal, north, rhsY, resultY);
                        for (int y = column.StartI, k = 0; y <= column.EndI; y++, k++)
                        {
                            // Column results go into NextTemperature of cell (column.J, y). This
                            // overwrites the row result for each cell the column sweep solves.
                            this.GetCell(column.J, y).NextTemperature = resultY[k];
                        }
                    }
                }

                // Change is measured across one full row-plus-column iteration, comparing PreviousTemperature with
                // the new NextTemperature.
                maxDelta = 0d;
                foreach (HeatBlock row in this.rowSegments)
                {
                    for (int x = row.StartI; x <= row.EndI; x++)
                    {
                        HeatCell cell = this.GetCell(x, row.J);
                        maxDelta = Math.Max(maxDelta, Math.Abs(cell.PreviousTemperature - cell.NextTemperature));
                    }
                }

                // Commits the iteration and refreshes PreviousTemperature as the next reference.
                foreach (HeatBlock row in this.rowSegments)
                {
                    for (int x = row.StartI; x <= row.EndI; x++)
                    {
                        HeatCell cell = this.GetCell(x, row.J);
                        cell.Temperature = cell.NextTemperature;
                        cell.PreviousTemperature = cell.NextTemperature;
                    }
                }
            }
            // Returns true whether tolerance was reached or the pass limit ran out.
            return true;
        }

        private void BuildRowSystem(double timeStep, HeatBlock row)
        {
            // Runs shorter than three cells are skipped. For longer runs, each cell adds one
            // equation with the same sign pattern as FillRowCoefficients: a negative diagonal and
            // positive off-diagonal conductances.
            int count = row.EndI - row.StartI + 1;
            if (count < 3)
            {
                return;
            }
            using (TridiagonalSolver solver = new TridiagonalSolver(count))
            {
                int x = row.StartI;
                int k = 0;
                while (x <= row.EndI)
                {
                    int y = row.J;
                    HeatCell cell = this.GetCell(x, y);
                    HeatCell west = this.GetCell(x - 1, y);
                    HeatCell east = this.GetCell(x + 1, y);
                    double width = this.GetWidth(cell);
                    double height = this.GetHeight(cell);
                    double diag = 0d;
                    // Interior material cell: the diagonal is minus the sum of both face
                    // conductances, plus a transient term TransientCoefficient·w·h/Δt when Δt is not near zero. This
                    // assumes both x neighbours exist. A null neighbour throws at .HalfResistanceX.
                    if (cell is HeatMaterialCell)
                    {
                        double westResistance = cell.HalfResistanceX + west.HalfResistanceX;
                        double eastResistance = cell.HalfResistanceX + east.HalfResistanceX;
                        diag -= 1d / westResistance * height;
                        diag -= 1d / eastResistance * height;
                        if (timeStep > 1e-10)
                        {
                            diag -= cell.TransientCoefficient * width * height / timeStep;
                        }
                    }
                    else if (cell is HeatInterfaceCell)
                    {
                        FvmBoundary bc = this.GetCellBoundary(cell as HeatInterfaceCell);
                        // Fixed-temperature boundary row: diagonal -1 with right-hand side -bc.Temperature, so
                        // the equation reduces to T = bc.Temperature.
                        if (bc.Kind == FvmBoundaryKind.FixedTemperature)
                        {
                            diag = -1d;
                        }
                        else
                        {
                            // Convective boundary: surface conductance bc.Conductance·h, plus the conductance
                            // toward the one adjacent material cell, east checked first.
                            if (bc.Conductance > 1e-08)
                            {
                                diag -= bc.Conductance * height;
                            }
                            if (east is HeatMaterialCell)
                            {
                                diag -= 1d / east.HalfResistanceX * height;
                            }
                            else if (west is HeatMaterialCell)
                            {
                                diag -= 1d / west.HalfResistanceX * height;
                            }
                        }
                    }
                    solver.Matrix.Diagonal[k] += diag;

                    // The last cell of the run gets no upper entry and the first gets no lower
                    // entry, which keeps the matrix tridiagonal with count rows.
                    if (k < count - 1)
                    {
                        double up = 0d;
                        if (cell is HeatInterfaceCell)
                        {
                            if (this.GetCellBoundary(cell as HeatInterfaceCell).Kind == FvmBoundaryKind.FixedTemperature)
                            {
                                up = 0d;
                            }
                            else if (east is HeatMaterialCell)
                            {
                                up = 1d / east.HalfResistanceX * height;
                            }
                        }
                        else
                        {
                            // East coupling: two half resistances in series times the face height.
                            // The east neighbour gets the same value as its lower entry, and both
                            // cells share one row height, so the matrix is symmetric between
                            // material cells.
                            up = 1d / (cell.HalfResistanceX + east.HalfResistanceX) * height;
                        }
                        solver.Matrix.Upper[k] += up;
                    }

                    if (k > 0)
                    {
                        double low = 0d;
                        if (cell is HeatInterfaceCell)
                        {
                            if (this.GetCellBoundary(cell as HeatInterfaceCell).Kind == FvmBoundaryKind.FixedTemperature)
                            {
                                low = 0d;
                            }
                            else if (west is HeatMaterialCell)
                            {
                                low += 1d / west.HalfResistanceX * height;
                            }
                        }
                        else
                        {
                            low += 1d / (west.HalfResistanceX + cell.HalfResistanceX) * height;
                        }
                        solver.Matrix.Lower[k] += low;
                    }

                    // Boundary right-hand side is -bc.Temperature·bc.Conductance·h for convection, or -bc.Temperature when bc.Conductance is near
                    // zero, which covers the fixed-temperature case.
                    double rhs = 0d;
                    if (cell is HeatInterfaceCell)
                    {
                        FvmBoundary bc = this.GetCellBoundary(cell as HeatInterfaceCell);
                        if (bc.Conductance > 1e-08)
                        {
                            rhs -= bc.Temperature * bc.Conductance * height;
                        }
                        else
                        {
                            rhs -= bc.Temperature;
                        }
                    }
                    else if (timeStep > 1e-10)
                    {
                        rhs += cell.Temperature * cell.TransientCoefficient * width * height / timeStep;
                    }
                    solver.Rhs[k] = rhs;
                    x++;
                    k++;
                }
                solver.Solve();
            }
        }

        private bool FillLineCoefficients(char direction, HeatBlock line, double timeStep, double[] diagonal, double[] lower, double[] upper, double[] south, double[] north, double[] rhs, out int count)
        {
            // Counts material cells, so that a line made only of boundary cells returns false and
            // is not solved.
            int materialCells = 0;
            // count is set before the length check, so the out parameter holds the run length even
            // when the method returns false.
            count = line.EndI - line.StartI + 1;
            if (count < 3)
            {
                return false;
            }
            int position = line.StartI;
            int k = 0;
            while (position <= line.EndI)
            {
                // line.J is the fixed index: the row's y for direction 'x', or the column's x for
                // 'y', and position walks the other index. prev and next are always the x
                // neighbours and below and above the y neighbours, whichever the direction.
                int fixedIndex = line.J;
                HeatCell cell, prev, next, below, above;
                if (direction == 'x')
                {
                    cell = this.GetCell(position, fixedIndex);
                    prev = this.GetCell(position - 1, fixedIndex);
                    next = this.GetCell(position + 1, fixedIndex);
                    below = this.GetCell(position, fixedIndex - 1);
                    above = this.GetCell(position, fixedIndex + 1);
                }
                else if (direction == 'y')
                {
                    cell = this.GetCell(fixedIndex, position);
                    prev = this.GetCell(fixedIndex - 1, position);
                    next = this.GetCell(fixedIndex + 1, position);
                    below = this.GetCell(fixedIndex, position - 1);
                    above = this.GetCell(fixedIndex, position + 1);
                }
                else
                {
                    // Any direction other than 'x' or 'y' throws, so the later direction tests
                    // only ever see those two values.
                    throw new Exception(GI.L(5887));
                }

                double width = this.GetWidth(cell);
                double height = this.GetHeight(cell);
                double diag = 0d;
                double acrossFlow = 0d;
                double boundaryFace = 0d;
                if (cell is HeatMaterialCell)
                {
                    // The x direction uses HalfResistanceX with height as the face length, and y uses HalfResistanceY with
                    // width.
                    if (direction == 'x')
                    {
                        // Along-line neighbours are read without a null check, so a material cell
                        // needs a cell on both sides along the line. A null neighbour throws, and
                        // Solve then reports false.
                        diag -= 1d / (cell.HalfResistanceX + prev.HalfResistanceX) * height;
                        diag -= 1d / (cell.HalfResistanceX + next.HalfResistanceX) * height;
                    }
                    else
                    {
                        diag -= 1d / (cell.HalfResistanceY + below.HalfResistanceY) * width;
                        diag -= 1d / (cell.HalfResistanceY + above.HalfResistanceY) * width;
                    }
                    if (timeStep > 1e-10)
                    {
                        // With SolveAdi's time step, for example TransientCoefficient 100 on a 1
                        // by 1 cell with Δt 100, this subtracts 1 from the diagonal.
                        diag -= cell.TransientCoefficient * width * height / timeStep;
                    }
                    // The couplings across the line (y neighbours of an x line, x neighbours of a
                    // y line) enter at their current temperatures, so each sweep balances the
                    // whole flow of the cell.
                    foreach (HeatCell side in direction == 'x' ? new HeatCell[] { below, above } : new HeatCell[] { prev, next })
                    {
                        if (side != null)
                        {
                            // Worked numbers: on an x line where every neighbour has
                            // HalfResistance 0.25 and all faces are 1 long, each face gives 2. The
                            // diagonal sums to -8 (two along, two across) and acrossFlow to
                            // -2·(T_below + T_above). Adding a transient term of 1 makes the
                            // diagonal -9.
                            double across = direction == 'x' ? 1d / (cell.HalfResistanceY + side.HalfResistanceY) * width : 1d / (cell.HalfResistanceX + side.HalfResistanceX) * height;
                            diag -= across;
                            acrossFlow -= across * side.Temperature;
                        }
                    }
                    materialCells++;
                }
                else if (cell is HeatInterfaceCell)
                {
                    FvmBoundary bc = this.GetCellBoundary(cell as HeatInterfaceCell);
                    if (bc.Kind == FvmBoundaryKind.FixedTemperature)
                    {
                        // The off-diagonals for this cell are forced to zero below, so its row
                        // holds only this diagonal.
                        diag = -1d;
                    }
                    else
                    {
                        // A boundary cell couples to its material neighbour: along the line (a y
                        // line runs along its column) when it has one there, else across it at the
                        // neighbour's current temperature; the surface conductance acts over the
                        // same face. A cell with no material neighbour keeps its temperature.
                        HeatCell lineNext = direction == 'x' ? next : above;
                        HeatCell linePrev = direction == 'x' ? prev : below;
                        HeatCell acrossNext = direction == 'x' ? above : next;
                        HeatCell acrossPrev = direction == 'x' ? below : prev;
                        if (lineNext is HeatMaterialCell || linePrev is HeatMaterialCell)
                        {
                            HeatCell material = lineNext is HeatMaterialCell ? lineNext : linePrev;
                            boundaryFace = direction == 'x' ? height : width;
                            diag -= 1d / (direction == 'x' ? material.HalfResistanceX : material.HalfResistanceY) * boundaryFace;
                        }
                        else if (acrossNext is HeatMaterialCell || acrossPrev is HeatMaterialCell)
                        {
                            HeatCell material = acrossNext is HeatMaterialCell ? acrossNext : acrossPrev;
                            boundaryFace = direction == 'x' ? width : height;
                            double across = 1d / (direction == 'x' ? material.HalfResistanceY : material.HalfResistanceX) * boundaryFace;
                            diag -= across;
                            acrossFlow -= across * material.Temperature;
                        }
                        // Worked numbers for an x line with next as the material neighbour:
                        // HalfResistanceX 0.1, height 0.5 and Conductance 10 give diagonal -5 - 5
                        // = -10, upper 5 and right-hand side -5·bc.Temperature. The boundary cell
                        // therefore settles at the mean of the neighbour's temperature and
                        // bc.Temperature.
                        if (bc.Conductance > 1e-08)
                        {
                            diag -= bc.Conductance * boundaryFace;
                        }
                        if (diag == 0d)
                        {
                            diag = -1d;
                            acrossFlow = -cell.Temperature;
                        }
                    }
                }
                diagonal[k] = diag;

                // For a boundary cell, upper and lower couple only to a material neighbour. A
                // neighbour that is another boundary cell, or a fixed-temperature cell itself,
                // gives zero.
                if (k < count - 1)
                {
                    double up = 0d;
                    if (cell is HeatInterfaceCell)
                    {
                        if (this.GetCellBoundary(cell as HeatInterfaceCell).Kind == FvmBoundaryKind.FixedTemperature)
                        {
                            up = 0d;
                        }
                        else if (next is HeatMaterialCell)
                        {
                            up = 1d / next.HalfResistanceX * height;
                        }
                    }
                    else
                    {
                        // A material cell takes the series conductance to next, the same value
                        // next receives as its lower entry.
                        up = 1d / (cell.HalfResistanceX + next.HalfResistanceX) * height;
                    }
                    upper[k] = up;
                }
                else
                {
                    // The last row's upper and the first row's lower are written as zero, so
                    // values left over from a longer line in the reused arrays do not leak into
                    // this one.
                    upper[k] = 0d;
                }

                if (k > 0)
                {
                    double low = 0d;
                    if (cell is HeatInterfaceCell)
                    {
                        if (this.GetCellBoundary(cell as HeatInterfaceCell).Kind == FvmBoundaryKind.FixedTemperature)
                        {
                            low = 0d;
                        }
                        else if (prev is HeatMaterialCell)
                        {
                            low += 1d / prev.HalfResistanceX * height;
                        }
                    }
                    else
                    {
                        low += 1d / (prev.HalfResistanceX + cell.HalfResistanceX) * height;
                    }
                    lower[k] = low;
                }
                else
                {
                    lower[k] = 0d;
                }

                // Vertical couplings are stored in north and south for the y sweep. For x lines
                // they are filled but not passed to TridiagonalMatrix.SolveThomas.
                if (k < count - 1)
                {
                    double toNorth = 0d;
                    if (cell is HeatInterfaceCell)
                    {
                        if (this.GetCellBoundary(cell as HeatInterfaceCell).Kind == FvmBoundaryKind.FixedTemperature)
                        {
                            toNorth = 0d;
                        }
                        else if (above is HeatMaterialCell)
                        {
                            toNorth = 1d / above.HalfResistanceY * width;
                        }
                    }
                    else if (above != null)
                    {
                        // above may be null at the grid edge or next to an empty slot, and the
                        // coupling then stays zero.
                        toNorth = 1d / (cell.HalfResistanceY + above.HalfResistanceY) * width;
                    }
                    north[k] = toNorth;
                }
                else
                {
                    north[k] = 0d;
                }

                if (k > 0)
                {
                    double toSouth = 0d;
                    if (cell is HeatInterfaceCell)
                    {
                        if (this.GetCellBoundary(cell as HeatInterfaceCell).Kind == FvmBoundaryKind.FixedTemperature)
                        {
                            toSouth = 0d;
                        }
                        else if (below is HeatMaterialCell)
                        {
                            toSouth += 1d / below.HalfResistanceY * width;
                        }
                    }
                    else if (below != null)
                    {
                        toSouth += 1d / (below.HalfResistanceY + cell.HalfResistanceY) * width;
                    }
                    south[k] = toSouth;
                }
                else
                {
                    // south[0] is cleared so the first row carries no coupling left over from an
                    // earlier line.
                    south[0] = 0d;
                }

                double right = 0d;
                if (cell is HeatInterfaceCell)
                {
                    FvmBoundary bc = this.GetCellBoundary(cell as HeatInterfaceCell);
                    if (bc.Conductance > 1e-08)
                    {
                        // boundaryFace is the face length set above for the material neighbour. It
                        // stays 0 when there was no such neighbour, so a convective cell without
                        // one gets no bc.Temperature term here.
                        right -= bc.Temperature * bc.Conductance * boundaryFace;
                    }
                    else
                    {
                        right -= bc.Temperature;
                    }
                }
                else if (timeStep > 1e-10)
                {
                    // The transient source is -Temperature·TransientCoefficient·w·h/Δt, matching the sign of the negative
                    // diagonal term.
                    right += -cell.Temperature * cell.TransientCoefficient * width * height / timeStep;
                }
                // acrossFlow carries the across-line neighbour terms, taken at their current
                // temperatures, to the right-hand side, using the same negative-diagonal sign
                // convention.
                rhs[k] = right + acrossFlow;
                position++;
                k++;
            }
            return materialCells > 0;
        }

        private void FillRowCoefficients(HeatBlock row, double timeStep, double[] lower, double[] diagonal, double[] upper, double[] rhs)
        {
            // Row-only version of FillLineCoefficients, without across-line couplings. diagonal,
            // lower and upper are built up with +=, so the caller must pass arrays whose first
            // count entries are zero, while rhs is overwritten. Material cells still need non-null
            // west and east neighbours.
            int count = row.EndI - row.StartI + 1;
            int x = row.StartI;
            int k = 0;
            while (x <= row.EndI)
            {
                int y = row.J;
                HeatCell cell = this.GetCell(x, y);
                HeatCell west = this.GetCell(x - 1, y);
                HeatCell east = this.GetCell(x + 1, y);
                double width = this.GetWidth(cell);
                double height = this.GetHeight(cell);
                double diag = 0d;
                if (cell is HeatMaterialCell)
                {
                    double westResistance = cell.HalfResistanceX + west.HalfResistanceX;
                    double eastResistance = cell.HalfResistanceX + east.HalfResistanceX;
                    diag -= 1d / westResistance * height;
                    diag -= 1d / eastResistance * height;
                    if (timeStep > 1e-10)
                    {
                        diag -= cell.TransientCoefficient * width * height / timeStep;
                    }
                }
                else if (cell is HeatInterfaceCell)
                {
                    FvmBoundary bc = this.GetCellBoundary(cell as HeatInterfaceCell);
                    if (bc.Kind == FvmBoundaryKind.FixedTemperature)
                    {
                        diag = -1d;
                    }
                    else
                    {
                        if (bc.Conductance > 1e-08)
                        {
                            diag -= bc.Conductance * height;
                        }
                        if (east is HeatMaterialCell)
                        {
                            diag -= 1d / east.HalfResistanceX * height;
                        }
                        else if (west is HeatMaterialCell)
                        {
                            diag -= 1d / west.HalfResistanceX * height;
                        }
                    }
                }
                diagonal[k] += diag;

                if (k < count - 1)
                {
                    double up = 0d;
                    if (cell is HeatInterfaceCell)
                    {
                        if (this.GetCellBoundary(cell as HeatInterfaceCell).Kind == FvmBoundaryKind.FixedTemperature)
                        {
                            up = 0d;
                        }
                        else if (east is HeatMaterialCell)
                        {
                            up = 1d / east.HalfResistanceX * height;
                        }
                    }
                    else
                    {
                        up = 1d / (cell.HalfResistanceX + east.HalfResistanceX) * height;
                    }
                    upper[k] += up;
                }

                if (k > 0)
                {
                    double low = 0d;
                    if (cell is HeatInterfaceCell)
                    {
                        if (this.GetCellBoundary(cell as HeatInterfaceCell).Kind == FvmBoundaryKind.FixedTemperature)
                        {
                            low = 0d;
                        }
                        else if (west is HeatMaterialCell)
                        {
                            low += 1d / west.HalfResistanceX * height;
                        }
                    }
                    else
                    {
                        low += 1d / (west.HalfResistanceX + cell.HalfResistanceX) * height;
                    }
                    lower[k] += low;
                }

                double right = 0d;
                if (cell is HeatInterfaceCell)
                {
                    FvmBoundary bc = this.GetCellBoundary(cell as HeatInterfaceCell);
                    if (bc.Conductance > 1e-08)
                    {
                        // For convection, the right-hand side is the surface conductance times the
                        // face height times bc.Temperature, negated to match the negative
                        // diagonal. Example: Conductance 10, height 0.5 and bc.Temperature 30 give
                        // -150.
                        right -= bc.Temperature * bc.Conductance * height;
                    }
                    else
                    {
                        right -= bc.Temperature;
                    }
                }
                else if (timeStep > 1e-10)
                {
                    // With timeStep at or below 1e-10, both this term and the diagonal's transient
                    // term drop out, leaving a steady balance.
                    right += -cell.Temperature * cell.TransientCoefficient * width * height / timeStep;
                }
                rhs[k] = right;
                x++;
                k++;
            }
        }

        /// <summary>
        /// Column counterpart of FillRowCoefficients. It uses HalfResistanceY, width as the face length and
        /// below/above neighbours. The same += precondition applies.
        /// </summary>
        private void FillColumnCoefficients(HeatBlock column, double timeStep, double[] lower, double[] diagonal, double[] upper, double[] rhs)
        {
            int count = column.EndI - column.StartI + 1;
            int y = column.StartI;
            int k = 0;
            while (y <= column.EndI)
            {
                // column.J holds the column's x index, and y walks StartI..EndI, the y range that
                // PartitioningIntoCells stored for the column.
                int x = column.J;
                HeatCell cell = this.GetCell(x, y);
                HeatCell below = this.GetCell(x, y - 1);
                HeatCell above = this.GetCell(x, y + 1);
                double width = this.GetWidth(cell);
                double height = this.GetHeight(cell);
                double diag = 0d;
                if (cell is HeatMaterialCell)
                {
                    double belowResistance = cell.HalfResistanceY + below.HalfResistanceY;
                    double aboveResistance = cell.HalfResistanceY + above.HalfResistanceY;
                    diag -= 1d / belowResistance * width;
                    diag -= 1d / aboveResistance * width;
                    if (timeStep > 1e-10)
                    {
                        diag -= cell.TransientCoefficient * width * height / timeStep;
                    }
                }
                else if (cell is HeatInterfaceCell)
                {
                    FvmBoundary bc = this.GetCellBoundary(cell as HeatInterfaceCell);
                    if (bc.Kind == FvmBoundaryKind.FixedTemperature)
                    {
                        diag = -1d;
                    }
                    else
                    {
                        if (bc.Conductance > 1e-08)
                        {
                            diag -= bc.Conductance * width;
                        }
                        // below is checked before above here, the reverse of the rows' east-first
                        // order.
                        if (below is HeatMaterialCell)
                        {
                            diag -= 1d / below.HalfResistanceY * width;
                        }
                        else if (above is HeatMaterialCell)
                        {
                            diag -= 1d / above.HalfResistanceY * width;
                        }
                    }
                }
                diagonal[k] += diag;

                if (k < count - 1)
                {
                    double up = 0d;
                    if (cell is HeatInterfaceCell)
                    {
                        if (this.GetCellBoundary(cell as HeatInterfaceCell).Kind == FvmBoundaryKind.FixedTemperature)
                        {
                            up = 0d;
                        }
                        else if (above is HeatMaterialCell)
                        {
                            up = 1d / above.HalfResistanceY * width;
                        }
                    }
                    else
                    {
                        up = 1d / (cell.HalfResistanceY + above.HalfResistanceY) * width;
                    }
                    upper[k] += up;
                }

                if (k > 0)
                {
                    double low = 0d;
                    if (cell is HeatInterfaceCell)
                    {
                        if (this.GetCellBoundary(cell as HeatInterfaceCell).Kind == FvmBoundaryKind.FixedTemperature)
                        {
                            low = 0d;
                        }
                        else if (below is HeatMaterialCell)
                        {
                            low += 1d / below.HalfResistanceY * width;
                        }
                    }
                    else
                    {
                        low += 1d / (below.HalfResistanceY + cell.HalfResistanceY) * width;
                    }
                    lower[k] += low;
                }

                double right = 0d;
                if (cell is HeatInterfaceCell)
                {
                    FvmBoundary bc = this.GetCellBoundary(cell as HeatInterfaceCell);
                    if (bc.Conductance > 1e-08)
                    {
                        // Face length here is width, since a boundary face in the y direction runs
                        // along x.
                        right -= bc.Temperature * bc.Conductance * width;
                    }
                    else
                    {
                        right -= bc.Temperature;
                    }
                }
                else if (timeStep > 1e-10)
                {
                    right += -cell.Temperature * cell.TransientCoefficient * width * height / timeStep;
                }
                rhs[k] = right;
                y++;
                k++;
            }
        }

        /// <summary>
        /// Factory that returns the solver through its IFvmHeat2D interface. The grid field stays
        /// null until Step002_SetGrid runs.
        /// </summary>
        public static IFvmHeat2D Create()
        {
            return new FvmHeatSolver2D();
        }

        /// <summary>
        /// Returns the list count after the add, which is the new material's 1-based position.
        /// GetCellMaterial and GetMaterial subtract one from the cell's MaterialIndex to find it.
        /// Example: the third material added returns 3 and is read from Materials[2].
        /// </summary>
        public int Step001_AddMaterial(IFvmMaterial mat)
        {
            this.Materials.Add(mat as HeatMaterial);
            return this.Materials.Count;
        }

        /// <summary>
        /// Replaces the grid and every cell slot with it, so all Step003 and Step005 calls must
        /// come after this one.
        /// </summary>
        public void Step002_SetGrid(double[] gridXDistances, double[] gridYDistances)
        {
            this.grid = new Grid2D(gridXDistances, gridYDistances);
        }

        /// <summary>
        /// Overwrites whatever occupies slot (i, j), including a boundary cell placed earlier. i
        /// and j are 1-based, and out-of-range values fail on the array's own bounds.
        /// </summary>
        public void Step003_SetCell(int i, int j, int matID)
        {
            this.grid.m_Cells[i - 1, j - 1] = new HeatMaterialCell(i, j, matID);
        }

        /// <summary>
        /// StartTemperature carries the start temperature.
        /// </summary>
        public void Step003_SetCell(int i, int j, int matID, double startTemperature)
        {
            HeatMaterialCell cell = new HeatMaterialCell(i, j, matID);
            cell.StartTemperature = startTemperature;
            this.grid.m_Cells[i - 1, j - 1] = cell;
        }

        /// <summary>
        /// Returns the 1-based boundary id for Step005. Kinds other than FvmBoundaryKind.HeatFlux and FvmBoundaryKind.Adiabatic widen the
        /// temperature range m_MinTemperature..m_MaxTemperature, and m_TemperatureSpan is its span.
        /// </summary>
        public int Step004_AddBoundary(IFvmBoundary boun)
        {
            // Links the boundary back to this solver through Solver before storing it.
            FvmBoundary b = boun as FvmBoundary;
            b.Solver = this;
            // The Temperature of heat-flux and adiabatic boundaries does not affect the range.
            // Example: adding fixed 20 and then convection 80 widens the range to cover 20..80.
            if (b.Kind != FvmBoundaryKind.HeatFlux && b.Kind != FvmBoundaryKind.Adiabatic)
            {
                this.m_MinTemperature = Math.Min(this.m_MinTemperature, b.Temperature);
                this.m_MaxTemperature = Math.Max(this.m_MaxTemperature, b.Temperature);
                this.m_TemperatureSpan = this.m_MaxTemperature - this.m_MinTemperature;
            }
            this.PhysicalElements.Add(b);
            // The count after the add is the id to pass as boundId, and GetCellBoundary reads
            // PhysicalElements[id - 1].
            return this.PhysicalElements.Count;
        }

        public void Step005_SetBoundaryCell(int i, int j, int boundId)
        {
            // Slots that already hold a cell are left alone, so a boundary never replaces a
            // material cell. In the reverse order, Step003 overwrites the boundary.
            if (this.grid.m_Cells[i - 1, j - 1] != null)
            {
                return;
            }
            this.grid.m_Cells[i - 1, j - 1] = new HeatInterfaceCell(i, j, boundId);
        }

        /// <summary>
        /// Collects every non-empty slot of the first Ni-1 by Nj-1 entries of grid.m_Cells.
        /// </summary>
        public List<IFvmEle> CreateEleTable()
        {
            List<IFvmEle> list = new List<IFvmEle>();
            // index runs over x in the outer loop and j over y in the inner loop, so elements come
            // out column by column.
            int count1 = this.grid.Ni - 1;
            int count2 = this.grid.Nj - 1;
            for (int index = 0; index < count1; ++index)
            {
                for (int j = 0; j < count2; ++j)
                {
                    if (this.grid.m_Cells[index, j] != null)
                        list.Add((IFvmEle)this.grid.m_Cells[index, j]);
                }
            }
            return list;
        }

        public IFvmMaterial GetMaterial(IFvmEle ele)
        {
            // Assumes ele is a HeatMaterialCell. A HeatInterfaceCell would throw an invalid cast.
            return this.Materials[((HeatMaterialCell)ele).MaterialIndex - 1];
        }

        public IFvmBoundary GetBoundary(IFvmEle ele)
        {
            // A null element gives null instead of throwing. A non-null element must be a
            // HeatInterfaceCell for the cast to succeed.
            if (ele == null)
            {
                return null;
            }
            return this.PhysicalElements[((HeatInterfaceCell)ele).ElementIndex - 1];
        }

        /// <summary>
        /// For both ends of every column and row segment, pairs the edge cell cx with its inner
        /// neighbour ix. When the end cell is not a boundary cell, the cell just outside is used,
        /// or a new HeatCell is created if that slot is empty. Rebuilds the segments first.
        /// </summary>
        public List<IFvmBCCellPair> GetBoundaryCells()
        {
            List<IFvmBCCellPair> pairs = new List<IFvmBCCellPair>();
            // The runs are rebuilt first, so the pairs match the current grid. rowSegments and
            // columnSegments are replaced along the way.
            this.PartitioningIntoCells();

            // cx and ix are reassigned on every path of every loop, so values from one segment
            // never carry over to the next.
            HeatCell cx = null;
            HeatCell ix = null;


            // First pass: the StartI end of each column run. The edge cell is the run's first cell
            // when that cell is a boundary, otherwise the cell just below the run.
            foreach (HeatBlock cell in this.columnSegments)
            {
                if (this.GetCell(cell.J, cell.StartI) is HeatInterfaceCell)
                {
                    cx = this.GetCell(cell.J, cell.StartI);
                    ix = this.GetCell(cell.J, cell.StartI + 1);
                }
                else
                {
                    int y = cell.StartI - 1;
                    int x = cell.J;
                    // Index 0 passes this check, and GetCell then returns null for it, so a fresh
                    // HeatCell is created at the grid edge.
                    if (x < 0 || y < 0 || (x > this.grid.m_CellCountI || y > this.grid.m_CellCountJ))
                        throw new Exception(GI.L(5964) + x.ToString() + GI.L(6009) + y.ToString() + GI.L(6012));
                    HeatCell outer = this.GetCell(x, y);
                    // In this case the inner cell is the run's own first cell, not the cell after
                    // it.
                    ix = this.GetCell(x, cell.StartI);
                    if (outer == null)
                        cx = new HeatCell(x, y);
                    else
                        cx = outer;
                }

                // A segment with CellCount below 2 gets no inner neighbour.
                if (cell.CellCount < 2)
                {
                    ix = null;
                }
                pairs.Add(new HeatBCCellPair(ix, cx));
            }

            // Second pass: the EndI end of each column run. When the run's last cell is not a
            // boundary cell, the cell one step above the run is used.
            foreach (HeatBlock cell in this.columnSegments)
            {
                if (this.GetCell(cell.J, cell.EndI) is HeatInterfaceCell)
                {
                    cx = this.GetCell(cell.J, cell.EndI);
                    ix = this.GetCell(cell.J, cell.EndI - 1);
                }
                else
                {
                    int y = cell.EndI + 1;
                    int x = cell.J;
                    // When the run's last cell is not a boundary cell and EndI equals
                    // m_CellCountJ, y lands one past m_CellCountJ and this check throws.
                    if (x < 0 || y < 0 || (x > this.grid.m_CellCountI || y > this.grid.m_CellCountJ))
                        throw new Exception(GI.L(6015) + x.ToString() + GI.L(6009) + y.ToString() + GI.L(6012));
                    HeatCell outer = this.GetCell(x, y);
                    ix = this.GetCell(x, cell.EndI);
                    if (outer == null)
                        cx = new HeatCell(x, y);
                    else
                        cx = outer;
                }

                if (cell.CellCount < 2)
                {
                    ix = null;
                }
                pairs.Add(new HeatBCCellPair(ix, cx));
            }

            // The third and fourth passes repeat the same logic for the StartI and EndI ends of
            // each row run, with x and y swapped.
            foreach (HeatBlock cell in this.rowSegments)
            {
                if (this.GetCell(cell.StartI, cell.J) is HeatInterfaceCell)
                {
                    cx = this.GetCell(cell.StartI, cell.J);
                    ix = this.GetCell(cell.StartI + 1, cell.J);
                }
                else
                {
                    int x = cell.StartI - 1;
                    int y = cell.J;
                    if (x < 0 || y < 0 || (x > this.grid.m_CellCountI || y > this.grid.m_CellCountJ))
                        throw new Exception(GI.L(6054) + x.ToString() + GI.L(6009) + y.ToString() + GI.L(6012));
                    HeatCell outer = this.GetCell(x, y);
                    ix = this.GetCell(cell.StartI, y);
                    if (outer == null)
                        cx = new HeatCell(x, y);
                    else
                        cx = outer;
                }

                if (cell.CellCount < 2)
                {
                    ix = null;
                }
                pairs.Add(new HeatBCCellPair(ix, cx));
            }
            foreach (HeatBlock cell in this.rowSegments)
            {
                if (this.GetCell(cell.EndI, cell.J) is HeatInterfaceCell)
                {
                    cx = this.GetCell(cell.EndI, cell.J);
                    ix = this.GetCell(cell.EndI - 1, cell.J);
                }
                else
                {
                    int x = cell.EndI + 1;
                    int y = cell.J;
                    if (x < 0 || y < 0 || (x > this.grid.m_CellCountI || y > this.grid.m_CellCountJ))
                        throw new Exception(GI.L(6095) + x.ToString() + GI.L(6009) + y.ToString() + GI.L(6012));
                    HeatCell outer = this.GetCell(x, y);
                    ix = this.GetCell(cell.EndI, y);
                    if (outer == null)
                        cx = new HeatCell(x, y);
                    else
                        cx = outer;
                }

                if (cell.CellCount < 2)
                {
                    ix = null;
                }
                pairs.Add(new HeatBCCellPair(ix, cx));
            }

            // The list holds two pairs per column run and two per row run, in this order: column
            // starts, column ends, row starts, row ends.
            return pairs;
        }

        /// <summary>
        /// Splits the grid into maximal runs of consecutive non-null cells. Rows are scanned along
        /// x, with J set to the row j. Columns are scanned along y, with J set to the column i. A
        /// gap ends the current run. A run reaching the grid edge is added after the loop.
        /// </summary>
        private void PartitioningIntoCells()
        {
            // Both lists are cleared first, so repeated calls do not duplicate runs.
            this.rowSegments.Clear();
            this.columnSegments.Clear();
            // For rows, i walks the LineCount y indices and j the GridCount x indices, so
            // GetCell(j, i) reads the cell at x = j, y = i. Example: in one row with slots 1, 2, 4
            // and 5 filled and 3 empty, the runs are 1..2 and 4..5.
            for (int i = 1; i <= this.LineCount; i++)
            {
                HeatBlock cell = new HeatBlock();
                for (int j = 1; j <= this.GridCount; j++)
                {
                    if (this.GetCell(j, i) != null)
                    {
                        // A fresh HeatBlock is taken to have StartI below zero, which marks it as not yet
                        // started.
                        if (cell.StartI < 0)
                        {
                            cell.StartI = j;
                        }
                        cell.EndI = j;
                        continue;
                    }
                    // An empty slot closes the open run, if there is one, and starts a fresh
                    // HeatBlock for the next run.
                    if (cell.StartI >= 0)
                    {
                        cell.J = i;
                        this.rowSegments.Add(cell);
                        cell = new HeatBlock();
                    }
                }
                if (cell.StartI >= 0)
                {
                    cell.J = i;
                    this.rowSegments.Add(cell);
                }
            }

            // Columns swap the roles: j walks x and i walks y, and each run stores its y bounds
            // with J set to the x index.
            for (int j = 1; j <= this.GridCount; j++)
            {
                HeatBlock cell = new HeatBlock();
                for (int i = 1; i <= this.LineCount; i++)
                {
                    if (this.GetCell(j, i) != null)
                    {
                        if (cell.StartI < 0)
                        {
                            cell.StartI = i;
                        }
                        cell.EndI = i;
                    }
                    else
                    {
                        if (cell.StartI >= 0)
                        {
                            cell.J = j;
                            this.columnSegments.Add(cell);
                            cell = new HeatBlock();
                        }
                    }
                }
                if (cell.StartI >= 0)
                {
                    cell.J = j;
                    this.columnSegments.Add(cell);
                }
            }
        }

        private void GenTopNodes()
        {
            int i;
            int j;

            // Visits the same Ni - 1 by Nj - 1 slots as CreateEleTable and calls ComputeSource on
            // each filled one. Solve runs this after partitioning and before any solver.
            int cntX2 = this.grid.Ni - 1;
            int cntY2 = this.grid.Nj - 1;
            for (i = 0; i < cntX2; i++)
            {
                for (j = 0; j < cntY2; j++)
                {
                    HeatCell node = this.grid.m_Cells[i, j];
                    if (node != null)
                    {
                        node.ComputeSource(this);
                    }
                }
            }
        }


        public bool WriteToFile(string name)
        {
            // Writing is handed to a HeatFileWriter built on this solver, and its result is
            // returned unchanged.
            HeatFileWriter obj = new HeatFileWriter(this);
            return obj.Write(name);
        }


        internal HeatMaterial GetCellMaterial(HeatMaterialCell cell)
        {
            // A null argument, including a HeatInterfaceCell passed through an as-cast, returns
            // null. The drawing code relies on this to skip the material color.
            if (cell == null)
            {
                return null;
            }

            return this.Materials[cell.MaterialIndex - 1];
        }

        private FvmBoundary GetCellBoundary(HeatInterfaceCell cell)
        {
            // A null argument returns null. Otherwise ElementIndex is the 1-based id returned by
            // Step004_AddBoundary.
            if (cell == null)
            {
                return null;
            }
            return this.PhysicalElements[cell.ElementIndex - 1];
        }

        public Grid2D Grid
        {
            // Setting the grid does not rebuild the runs. Solve, GetBoundaryCells and the drawing
            // code each rebuild them themselves.
            set
            {
                this.grid = value;
            }
            get
            {
                return this.grid;
            }
        }

        public int GridCount
        {
            get
            {
                // Cells along x are counted as division positions minus one, so 6 positions give 5
                // columns. PartitioningIntoCells uses this as its x range.
                return this.grid.m_DivX.Length - 1;
            }
        }

        public int LineCount
        {
            get
            {
                // Same rule along y: the number of row positions minus one, used as the y range of
                // the runs.
                return this.grid.m_DivY.Length - 1;
            }
        }

        public PointF GetSize()
        {
            // The size is the last x and y division positions. A null grid, an extent below 0.0001
            // in either direction, or any exception gives PointF.Empty.
            try
            {
                Grid2D currentGrid = this.grid;
                if (currentGrid == null)
                {
                    return PointF.Empty;
                }
                float x = (float)this.grid.DivisonDistancesX[currentGrid.DivisonDistancesX.Length - 1];
                float y = (float)this.grid.DivisonDistancesY[currentGrid.DivisonDistancesY.Length - 1];
                if (Math.Abs(x) < 0.0001f)
                {
                    return PointF.Empty;
                }
                if (Math.Abs(y) < 0.0001f)
                {
                    return PointF.Empty;
                }
                return new PointF(x, y);
            }
            catch
            {
                return PointF.Empty;
            }
        }

        public RectangleF GetBox()
        {
            try
            {
                Grid2D currentGrid = this.grid;
                if (currentGrid == null)
                {
                    return RectangleF.Empty;
                }
                // The box starts at the first division positions and takes the last positions as
                // width and height. The same near-zero and exception rules as GetSize apply.
                float x0 = (float)this.grid.DivisonDistancesX[0];
                float y0 = (float)this.grid.DivisonDistancesY[0];
                float x = (float)this.grid.DivisonDistancesX[currentGrid.DivisonDistancesX.Length - 1];
                float y = (float)this.grid.DivisonDistancesY[currentGrid.DivisonDistancesY.Length - 1];
                if (Math.Abs(x) < 0.0001f)
                {
                    return RectangleF.Empty;
                }
                if (Math.Abs(y) < 0.0001f)
                {
                    return RectangleF.Empty;
                }
                return new RectangleF(x0, y0, x, y);
            }
            catch
            {
                return RectangleF.Empty;
            }
        }

        /// <summary>
        /// Rebuilds segments and topology before solving. Any exception becomes false. FvmSolveType.UnsteadyTriDiagonal and
        /// unlisted types return false without solving. FvmSolveType.SteadyTriDiagonal runs SolveAdi.
        /// </summary>
        public bool Solve(eIFvmHeat2DSolveType type)
        {
            bool result = false;

            try
            {
                // Runs are rebuilt and cells prepared on every call, so grid edits made between
                // calls are picked up. Both steps sit inside the try, so their exceptions also
                // come back as false.
                this.PartitioningIntoCells();
                this.GenTopNodes();
                // The interface enum is cast to FvmSolveType by numeric value, so its values must
                // line up with that enum's cases.
                switch ((FvmSolveType)type)
                {
                    // SteadyIterative marches 10001 explicit steps, while UnsteadyIterative runs a
                    // single step.
                    case FvmSolveType.SteadyIterative:
                        result = this.SolveExplicit();
                        break;
                    case FvmSolveType.UnsteadyIterative:
                        result = this.SolveExplicitStep();
                        break;
                    case FvmSolveType.SteadyTriDiagonal:
                        result = this.SolveAdi(0d);
                        break;
                    case FvmSolveType.UnsteadyTriDiagonal:
                        break;
                }
                return result;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public PlotElementList GetSolutionToDraw(float isoThermDistance, float[] fixTemperatures)
        {
            PlotElementList listElements = null;
            // A spacing above 0.001 adds isotherm lines at that spacing, with fixTemperatures
            // passed on. Otherwise only the filled cell rectangles are returned.
            if (isoThermDistance > 0.001f)
            {
                listElements = this.CreateListElementOneMaterial();
                if (listElements != null && isoThermDistance > 0.001f)
                {
                    bool isThermes = listElements.CalcIsoThermes(isoThermDistance, fixTemperatures);
                }
            }
            else
            {
                listElements = this.CreateListElementOneMaterial();
            }
            return listElements;
        }

        #region misc private

        private PlotElementList CreateListElementOneMaterial()
        {
            try
            {
                // LastError is cleared on entry and set on failure, so after a call it shows
                // whether the last build threw. The catch returns an empty list, not null.
                this.LastError = null;
                //********CREATE ARRAYS OF ELEMENTS: ONE MATERIAL ELEMENTS AND BOUNDARY ELEMENTS**************
                PlotList<PlotElementBase> listElements = new PlotList<PlotElementBase>();
                PlotList<PlotElementBase> bcElements = new PlotList<PlotElementBase>();
                //=========================================================================
                
                int colorType = 0;                            
                // The runs are rebuilt here as well, so drawing does not depend on an earlier
                // Solve.
                this.PartitioningIntoCells();
                
                float minT = 0;
                float maxT = 0;
                if (this.rowSegments.Count > 0)
                {
                    // The range is seeded from the first run's first cell instead of zero, so a
                    // field lying entirely above or below zero still gets its true min and max.
                    minT = maxT = (float)this.GetCell(this.rowSegments[0].StartI, this.rowSegments[0].J).Temperature;
                    foreach (HeatBlock node in this.rowSegments)
                    {
                        for (int i = node.StartI; i <= node.EndI; i++)
                        {
                            int j = node.J;
                            HeatCell cell = this.GetCell(i, j);
                            if (cell != null)
                            {
                                minT = Math.Min(minT, (float)cell.Temperature);
                                maxT = Math.Max(maxT, (float)cell.Temperature);
                            }
                        }
                    }
                }
                float deltaT = maxT - minT;
                float scaleT = 1;
                if (Math.Abs(deltaT) > 0.000001)
                {
                    // Scales the temperature span to 1000 units: minT 20 and maxT 70 give scaleT
                    // 20. A span of 1e-06 or less keeps scaleT at 1 to avoid dividing by almost
                    // zero.
                    scaleT = 1000 / deltaT;
                }
                
                // The bounds start at zero rather than at the first cell, so the reported extent
                // always includes the origin.
                float minX = 0;
                float minY = 0;
                float maxX = 0;
                float maxY = 0;
                PointF p1 = new PointF();
                PointF p4 = new PointF();

                if (this.rowSegments.Count > 0)
                {
                    foreach (HeatBlock node in this.rowSegments)
                    {
                        for (int i = node.StartI; i <= node.EndI; i++)
                        {
                            int j = node.J;
                            HeatCell cell = this.GetCell(i, j);
                            if (cell != null)
                            {
                                // GetPlotCoords fills p1 and p4 as opposite corners. The
                                // rectangle's four nodes go p1, (p4.X, p1.Y), p4, (p1.X, p4.Y),
                                // and all of them carry the cell's single temperature.
                                bool b = cell.GetPlotCoords(this, ref p1, ref p4);
                                PlotRectangleElement eleRect = new PlotRectangleElement(
                                    new HeatNode(p1.X, p1.Y, (float)cell.Temperature),
                                    new HeatNode(p4.X, p1.Y, (float)cell.Temperature),
                                    new HeatNode(p4.X, p4.Y, (float)cell.Temperature),
                                    new HeatNode(p1.X, p4.Y, (float)cell.Temperature));
                                HeatMaterial matOpt = this.GetCellMaterial(cell as HeatMaterialCell);
                                if (matOpt != null)
                                {
                                    eleRect.colorArgb = matOpt.FillColor.ToArgb();
                                }
                                // The boundary color is applied after the material color, so it
                                // sets the fill whenever GetCellBoundary finds a boundary.
                                FvmBoundary bondOpt = this.GetCellBoundary(cell as HeatInterfaceCell);
                                if (bondOpt != null)
                                {
                                    eleRect.colorArgb = bondOpt.FillColor.ToArgb();
                                }
                                listElements.Add(eleRect);
                                minX = Math.Min(minX, p1.X);
                                maxX = Math.Max(maxX, p4.X);
                                minY = Math.Min(minY, p1.Y);
                                maxY = Math.Max(maxY, p4.Y);
                            }
                        }
                    }
                }

                //***********************EXIT RESULT************************
                PlotElementList resultElement = new PlotElementList(listElements);
                resultElement.AddRangeBC(bcElements);
                resultElement.fillColorType = colorType;
                resultElement.scaleT = scaleT;
                resultElement.minT = minT;
                resultElement.maxT = maxT;
                // Size is the span of the collected corners, measured from the zero-seeded
                // minimum.
                resultElement.sizeX = maxX - minX;
                resultElement.sizeY = maxY - minY;
                resultElement.minX = minX;
                resultElement.minY = minY;
                return resultElement;
                //*********************************************************
            }
            catch (Exception e)
            {
                this.LastError = e;

                return new PlotElementList(new PlotList<PlotElementBase>());
            }
        }
        #endregion misc
    }
}
