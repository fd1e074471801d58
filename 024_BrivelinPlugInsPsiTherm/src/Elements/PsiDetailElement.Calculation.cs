/*
 * Runs a steady two-dimensional heat-conduction calculation for a detail and reports its result
 * either as a psi-value or as an f-value. ExternCalc drives the whole run: it opens a live
 * protocol form, reuses the mesh or builds one, creates a solver for the chosen value type, solves
 * it, spreads heat flow over the mesh zones, and then writes the results for that type. Afterwards
 * the protocol lines are saved into PsiProps and can be shown again in a modal dialog. The steps
 * share the instance fields protoForm, mesh2D, femHeat and the result objects, so femHeat must be
 * solved and resultsFValCalc created before CalcFValues runs. The point tests need mesh2D to be
 * built.
 */
using System;
using System.Runtime.CompilerServices;
using System.Text;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Windows.Forms;
using System.Resources;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using A;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.PlugIns.PsiTherm.Printout;
using Brivelin.PlugIns.PsiTherm.Resources;
using Brivelin.PlugIns.PsiTherm.Mesh;
using DraraLio;
using DraraLio.Fem2DHeat;
using DraraLio.Fem2DHeat.Plot;
using DraraLio.FemMath;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    /// <summary>
    /// Eine PsiDetail-Element wird verwendet um einen waermetechnischen Detailberechnung durchzuführen
    /// </summary>
    public partial class PsiDetailElement : AECElement, IPsiDetailElement
	{
		/// <summary>
		/// Entry point for a calculation. When the unsteady option is set, the work goes to
		/// ExternCalcUnsteady and none of the steady steps below run.
		/// </summary>
		internal void ExternCalc(IView view, bool showMessage)
		{
            if (this.PsiProps.CalcUnsteady == true)
            {
                ExternCalcUnsteady(view);
                return;
            }

			// Cleared first so that the catch and finally blocks never close a protocol form left
			// over from an earlier run.
			this.protoForm = null;
			try
			{
                NumberFormatInfo nfi = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat;
                // This changes the number format of the calling thread's culture itself. Every
                // later number formatted on this thread with a default precision, such as the N or
                // F formats, then shows two decimals, and this holds beyond this calculation too.
                // A read-only format is left as it is.
                if (nfi.IsReadOnly == false)
                {
                    nfi.NumberDecimalDigits = 2;
                }
                // The first protocol form is interactive and offers a break button while the
                // solver runs. At the end its lines are copied into a second, non-interactive
                // form.
                this.protoForm = new PsiThermCalcProtocol();

                this.protoForm.ShowInteractiv = true;
                this.protoForm.ButtonBreakShow = true;
                this.protoForm.ButtonContinueShow = false;

                this.protoForm.Show();

                // The header block is written only when a FEM calculation will run, and only for
                // the two value types that are handled.
                if (this.PsiProps.CalcWithFemCalculation == true)
                {
                    switch (this.PsiProps.CalcType)
                    {
                        case ePsiThermTypeOfCalculation.psiValue: // PSI-Calc
                            this.protoForm.Writeln(TF.L(53981));
                            this.protoForm.ResWrLn(TF.L(56101), TF.L(16149));
                            this.protoForm.Writeln(TF.L(53981));
                            this.protoForm.Writeln("");
                            break;
                        case ePsiThermTypeOfCalculation.fValue: // F-Calc
                            this.protoForm.Writeln(TF.L(53981));
                            this.protoForm.ResWrLn(TF.L(56148), TF.L(16174));
                            this.protoForm.Writeln(TF.L(53981));
                            this.protoForm.Writeln("");
                            break;
                    }
                }

                // Power elements are updated before the mesh check, so this happens even when an
                // existing mesh is reused.
                this.ExternPowerElementUpdate();

				// The mesh is built only when none exists, so later runs reuse the mesh from the
				// first one. When the build fails, the field is reset to null, which makes the
				// next call try again.
				if (this.mesh2D == null)
				{
                    this.mesh2D = new Mesh2D(this);

					// The handler is attached before the build so that mesh messages sent while
					// the build runs already reach SearchMesh2DEvent.
					this.mesh2D.SendeMeshInfo += new Mesh2D.Mesh2DEventHandler(this.SearchMesh2DEvent);
                    if (this.BuildOptimizedMesh(view) == false)
                    {
                        string message = ResourceHelper.GetString(TF.L(18703));
                        string caption = ResourceHelper.GetString(TF.L(771));
                        DialogResult r = MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        this.mesh2D = null;
                        return;
                    }
				}

                // The number of separate temperature groups is stored on the instance before any
                // solver is created.
                this.countOfDifferentTemperatureBCs = CountTemperatureGroups();

                if (this.PsiProps.Modus == ePsiThermModus.simple)
                {
                    // In simple mode, for reference or real-geometry modules, one chained
                    // assignment turns off both the convergence check and automatic refinement.
                    if (((this.PsiProps.ModuleCalcType == ePsiThermModuleCalcType.reference) || ((this.PsiProps.ModuleCalcType == ePsiThermModuleCalcType.real_geometry)) == true))
                    {
                        this.PsiProps.CalcCheckConvergence = this.PsiProps.CalcWithAutoRefine = false;
                    }
                }

                femPlot = null; // previously saved result wraps must not appear during visual adaption next time after rebuild

                // Create the required solver
                switch (this.PsiProps.CalcType)
                {
                    case ePsiThermTypeOfCalculation.psiValue: // PsiValue calculation
                        // Each run gets a new solver from the mesh and a new result object for the
                        // chosen type only. The result object of the other type keeps its earlier
                        // contents.
                        femHeat = this.mesh2D.CreateHeatConduction(A.SolverValue.PsiValue);
                        resultsPsiCalc = new ResultPsiValuesClass();
                        break;
                    case ePsiThermTypeOfCalculation.fValue: // F-Value calculation
                        femHeat = this.mesh2D.CreateHeatConduction(A.SolverValue.FValue);
                        resultsFValCalc = new ResultFValuesClass();
                        break;
                }

                // eigentliche Berechnung
                if ((this.PsiProps.CalcWithFemCalculation == true) && (femHeat != null))
                {
                    // The calculation block runs only when the mesh has fewer zones than the
                    // large-system limit. At or above the limit, no solver work is done, but the
                    // protocol strings are still saved below.
                    if (this.mesh2D.Modules.Count < (int)PsiTherm.LIMIT_WARNING_FOR_VERY_LARGE_SYSTEMS) // LIMIT_WARNING_FOR_VERY_LARGE_SYSTEMS
                    {
                        bool isHeatFlowConverged;
                        double heatFlowPerMeter;
                        // Both helpers show their own message before they return false. An early
                        // return here skips MakeCalcProtocolStrings, so the protocol saved from
                        // the previous run stays in PsiProps, and finally closes the form.
                        if (this.PrepareForRepeatedCalculation(out isHeatFlowConverged, out heatFlowPerMeter) == false)
                        {
                            return;
                        }

                        // Receives the convergence flag and the heat flow per meter found during
                        // preparation; the heat flow is passed by reference.
                        if (this.LimitAreaConductivities(isHeatFlowConverged, ref heatFlowPerMeter) == false)
                        {
                            return;
                        }

                        switch (this.PsiProps.CalcType)
                        {
                            case ePsiThermTypeOfCalculation.psiValue: // PsiValue calculation
                                this.WriteCalcResults();
                                // The room matrix is computed only for multi-temperature psi runs,
                                // after the normal results are written.
                                if (this.PsiProps.CalcWithMultiTemp)
                                {
                                    this.CalcRoomMatrix();
                                }
                                break;
                            case ePsiThermTypeOfCalculation.fValue: // F-Value calculation
                                this.CalcFValues();
                                break;
                        }

                        if (this.protoForm != null)
                        {
                            this.protoForm.Writeln(TF.L(54886));
                            this.protoForm.ResWrLn(TF.L(55003), TF.L(17193));
                            this.protoForm.Writeln(TF.L(54886));
                            this.protoForm.Writeln("");
                        }
                    }
                }

                // Must run before the form is closed and nulled just below, because it reads the
                // lines of that form.
                this.MakeCalcProtocolStrings();

                if (this.protoForm != null)
                {
                    // A new form gets a copy of all lines so that the interactive form can be
                    // closed. The copy shows a continue button instead of a break button. It is
                    // disposed even when it was never shown.
                    PsiThermCalcProtocol protoForm2 = new PsiThermCalcProtocol();
                    protoForm2.Lines.AddRange(this.protoForm.Lines);
                    this.protoForm.Close();
                    this.protoForm = null;

                    if (showMessage == true)
                    {
                        protoForm2.ShowInteractiv = false;
                        protoForm2.ButtonBreakShow = false;
                        protoForm2.ButtonContinueShow = true;

                        protoForm2.FillListView();
                        DialogResult resultDialog = protoForm2.ShowDialog();
                    }
                    protoForm2.Dispose();
                }


                return;
			}
			catch (Exception ex)
			{
                // When the solver recorded an exception, a message box appears only for an
                // OutOfMemoryException, and the protocol also gets that note. When no solver
                // exists or it recorded nothing, the caught exception's stack trace goes to the
                // log.
                if (this.femHeat != null && this.femHeat.Exception != null)
                {
                    if (this.femHeat.Exception is OutOfMemoryException)
                    {
                        string message2 = ResourceHelper.GetString(TF.L(18670));
                        string caption2 = ResourceHelper.GetString(TF.L(771));
                        if (this.protoForm != null)
                        {
                            this.protoForm.Writeln(TF.L(55120));
                            this.protoForm.Writeln(TF.L(55258));
                            this.protoForm.Writeln(TF.L(55120));
                        }
                        MessageBox.Show(message2, caption2, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
                else
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Error);
                }

				return;
            }
            finally
            {
                // On the normal path the form is already null at this point. This block closes a
                // form left open by an early return or by an exception.
                if (this.protoForm != null)
                {
                    this.protoForm.Close();
                    this.protoForm = null;
                }
            }
        }

        /// <summary>
        /// Hooks the convergence handler, solves, and rejects a solution whose heat flow is close
        /// to zero. Every failure shows a message box and returns false. On success it returns the
        /// heat flow per meter and a convergence flag that is always true.
        /// </summary>
        private bool PrepareForRepeatedCalculation(out bool isHeatFlowConverged, out double heatFlowPerMeter)
        {
            isHeatFlowConverged = true;
            heatFlowPerMeter = 0.0;

            // The try also covers the event subscription. Any exception, from the subscription,
            // the solver or the heat flow evaluation, shows the same message as a failed solve.
            try
            {
                // Konvergenz-Event
                femHeat.OnCalculate += new DraraLio.MeFemThermEvents.OnCalculateEventHandler(this.femCalcEvent);

                // Wärmestromberechnung setup
                if (femHeat.ExternStep005_Solve() == false)
                {
                    string message = ResourceHelper.GetString(TF.L(18639));
                    string caption = ResourceHelper.GetString(TF.L(771));
                    DialogResult r = MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return false;
                }

                // A total heat flow below 0.0001 W/m in magnitude counts as having no heat flow,
                // and the run stops.
                if (Math.Abs(femHeat.HeatFlowPerMeter) < 0.0001)
                {
                    string message3 = ResourceHelper.GetString(TF.L(20954));
                    string caption3 = ResourceHelper.GetString(TF.L(771));
                    DialogResult r3 = MessageBox.Show(message3, caption3, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return false;
                }

                // Initialisierung
                isHeatFlowConverged = true;
                heatFlowPerMeter = femHeat.HeatFlowPerMeter;
                // Because the flag passed here is true, the convergence-based branch of
                // EvaluateAreaHeatFlow always runs from this path.
                EvaluateAreaHeatFlow(isHeatFlowConverged, ref heatFlowPerMeter, this.mesh2D.Modules, femHeat);
                return true;
            }
            catch
            {
                string message2 = ResourceHelper.GetString(TF.L(18639));
                string caption2 = ResourceHelper.GetString(TF.L(771));
                DialogResult r2 = MessageBox.Show(message2, caption2, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
        }

        /// <summary>
        /// Rebuilds the saved protocol from the current form lines. When no form exists, the list
        /// is left empty.
        /// </summary>
        private void MakeCalcProtocolStrings()
        {
            this.PsiProps.CalcProtocolStrings.Clear();
            if (this.protoForm != null)
            {
                foreach (string line in this.protoForm.Lines)
                {
                    // A line is dropped only when its first three characters equal the marker
                    // text. Lines shorter than three characters are always kept.
                    if (line.Length < 3 || line.Substring(0, 3) != TF.L(56191))
                    {
                        this.PsiProps.CalcProtocolStrings.Add(line);
                    }
                }
            }
        }

        /// <summary>
        /// Sets the HeatFlow of each zone. Without convergence, only window zones get a value,
        /// their total heat flow from the solver, and the heat flow per meter is read again. With
        /// convergence, each zone gets a value based on its convection heat flow compared with its
        /// neighbours, and heatFlowPerMeter is left unchanged.
        /// </summary>
        private static void EvaluateAreaHeatFlow(bool isHeatFlowConverged, ref double heatFlowPerMeter, List<MeshZone> areas, DraraLio.HeatConduction2D femHeat)
        {
            if (isHeatFlowConverged == false)
            {
                heatFlowPerMeter = femHeat.HeatFlowPerMeter;

                foreach (MeshZone area in areas)
                {
                    WindowArea windowArea = area.Material as WindowArea;
                    if (windowArea != null)
                    {
                        area.HeatFlow = windowArea.Ext_GetTotalHeatFlow(femHeat);
                    }
                }
            }
            else
            {
                // These values are passed by reference and reused from zone to zone. They are read
                // only when the call for the current zone returns true.
                double ratio = 0.0;
                double groesse = 0.0;
                double lambdascale = 0.0;
                // The start value is lower than any real value. When no window zone gives a value,
                // it stays at -1e99, diffLimit becomes negative, and every difference passes the
                // test below.
                double maxConvectionHeatFlow = -1e99;

                // maximalen Konvektionswärmestrom suchen
                foreach (MeshZone area in areas)
                {
                    double convectionHeatFlow = 0.0;
                    WindowArea windowArea = area.Material as WindowArea;
                    if (windowArea != null)
                    {
                        if (windowArea.Ext_GetTotalLambdaScaleAndSize(femHeat, ref ratio, ref groesse, ref lambdascale) == true)
                        {
                            // Zones that are not windows, or whose lookup fails, keep a convection
                            // heat flow of 0 and still take part in the neighbour comparison.
                            convectionHeatFlow = ratio * lambdascale;
                            maxConvectionHeatFlow = Math.Max(maxConvectionHeatFlow, convectionHeatFlow);
                        }
                    }
                    area.ConvectionHeatFlow = convectionHeatFlow;
                }
                // Differences up to 1 % of the largest convection heat flow are ignored. Example:
                // with a maximum of 200, the limit is 2. A zone at 50 next to one at 10 gets 40;
                // next to one at 49 it gets nothing.
                double diffLimit = maxConvectionHeatFlow / 100.0;

                foreach (MeshZone area in areas)
                {
                    // Starts at 0 and is raised through Math.Max. A zone therefore only takes
                    // positive excess over a neighbour, and a zone that is cooler than all its
                    // neighbours ends at 0.
                    double maxHeatFlow = 0.0;
                    foreach (IAreaInterfaceHeatElement interfaceElem in area.InterfaceHeatElements)
                    {
                        if (interfaceElem.Ext_OtherInterface != null && interfaceElem.Ext_OtherInterface.Area != null)
                        {
                            double diff = area.ConvectionHeatFlow - interfaceElem.Ext_OtherInterface.Area.ConvectionHeatFlow;
                            if (Math.Abs(diff) > diffLimit)
                            {
                                maxHeatFlow = Math.Max(maxHeatFlow, diff);
                            }
                        }
                    }
                    area.HeatFlow = maxHeatFlow;
                }
            }
        }

        private bool PointInCalcRegion(double x, double y)
        {
            // Gathers the element of every zone whose contours contain the point or have it on an
            // edge, within a 0.001 tolerance. The result is true only when at least one window
            // super element and no non-window super element were found.
            BaseObjectCollList inElements = new BaseObjectCollList();
            Vector2 point2d = new Vector2(x, y);

            foreach (MeshZone area in this.mesh2D.Modules)
            {
                bool isPointInside = false;

                foreach (Poly2Ex poly2Ex in area.Polygons)
                {
                    foreach (Poly2 element in poly2Ex.Contours)
                    {
                        // Prüfung, ob Punkt im Element ist
                        if (element.IsPointOfPoly(point2d, 0.001) == true)
                        {
                            isPointInside = true;
                            break;
                        }

                        // Prüfung, ob Punkt auf Kante liegt
                        for (int i = 0; i < element.Points.Count && isPointInside == false; i++)
                        {
                            // The modulo closes the polygon. With 4 points, i = 3 gives i2 = 0, so
                            // the last edge from the last point back to the first is tested too.
                            int i2 = (i + 1) % element.Points.Count;

                            if (point2d.OnLineSegment(element.Points[i], element.Points[i2]) == true)
                            {
                                isPointInside = true;
                                break;
                            }
                        }
                        if (isPointInside == true)
                        {
                            break;
                        }
                    }
                    if (isPointInside == true)
                    {
                        break;
                    }
                }
                if (isPointInside == true)
                {
                    inElements.Add(area.Element as BaseObject);
                }
            }

            int numberOfWindows = 0;
            int numberOfNotWindows = 0;

            // Elements that are not ISuperElement, including null when a zone element is not a
            // BaseObject, count neither as windows nor as other elements.
            foreach (BaseObject baseObject in inElements)
            {
                ISuperElement superElement = baseObject as ISuperElement;
                if (superElement != null)
                {
                    if (superElement.SuperProps.IsWindow4108 == true)
                    {
                        numberOfWindows++;
                    }
                    else
                    {
                        numberOfNotWindows++;
                    }
                }
            }

            // Example: a point shared by a window and a wall gives 1 and 1 and so false. A point
            // inside one window only gives 1 and 0 and so true.
            if (numberOfWindows > 0 && numberOfNotWindows == 0) return true;
            return false;
        }

        /// <summary>
        /// Returns true when the point lies on a corner or an edge of a window polygon.
        /// </summary>
        private bool PointInWindow(double x, double y)
        {
            // Returns at the first window contour that holds the point, whether it lies inside or
            // on an edge. Zones whose element is not ISuperElement are skipped.
            Vector2 point2d = new Vector2(x, y);

            foreach (MeshZone area in this.mesh2D.Modules)
            {
                ISuperElement superElement = area.Element as ISuperElement;
                if (superElement != null)
                {
                    if (superElement.SuperProps.IsWindow4108 == true)
                    {
                        foreach (Poly2Ex poly2Ex in area.Polygons)
                        {
                            foreach (Poly2 poly2 in poly2Ex.Contours)
                            {
                                // Prüfung, ob Punkt im Element ist
                                if (poly2.IsPointOfPoly(point2d, 0.001) == true)
                                {
                                    return true;
                                }

                                // Prüfung, ob Punkt auf Kante liegt
                                for (int i = 0; i < poly2.Points.Count; i++)
                                {
                                    // Wraps back to index 0 so that the closing edge of the
                                    // contour is also tested.
                                    int i2 = (i + 1) % poly2.Points.Count;

                                    if (point2d.OnLineSegment(poly2.Points[i], poly2.Points[i2]) == true)
                                    {
                                        return true;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Evaluates the solved f-value model. It writes the boundary flow table, finds the lowest
        /// inside and outside surface temperatures, and applies an optional frame correction. It
        /// then computes the temperature factor f_Rsi and compares it with the minimum from
        /// PsiProps.
        /// </summary>
        private void CalcFValues()
        {
            if (this.protoForm != null)
            {
                this.protoForm.Writeln(TF.L(54886));
                this.protoForm.ResWrLn(TF.L(56198), TF.L(16199));
                this.protoForm.Writeln("");
            }

            HeatConduction2D femHeat0 = this.femHeat;

            // The base total heat flow is set only when it is still about zero, so a value that is
            // already set is kept.
            if (Math.Abs(this.resultsFValCalc.TotalHeatFlowBase) < 0.0001)
            {
                this.resultsFValCalc.TotalHeatFlowBase = femHeat0.HeatFlowPerMeter;
            }

            List<BoundaryFlowEntry> modulBoundaryFlowEntries = femHeat0.CalcBoundaryFlowList(); // BoundaryFlowEntry

            this.FillCalcListView(modulBoundaryFlowEntries); // Protokoll schreiben

            // 1e300 marks a value that has not been found. It stays unchanged when no entry has
            // the matching sign of q.
            double minTemperaturInside = 1e300;
            double minTemperaturOutside = 1e300;

            // Innenseite Mindest-Flächentemperatur suchen
            foreach (BoundaryFlowEntry entry in modulBoundaryFlowEntries)
            {
                // Entries with positive q count as the inside side and entries with negative q as
                // the outside side. Entries with q of exactly 0 belong to neither.
                if (entry.q > 0)
                {
                    minTemperaturInside = Math.Min(minTemperaturInside, entry.minFaceTemp);
                }
            }

            // Außenseite Mindest-Flächentemperatur suchen
            foreach (BoundaryFlowEntry entry in modulBoundaryFlowEntries)
            {
                if (entry.q < 0)
                {
                    minTemperaturOutside = Math.Min(minTemperaturOutside, entry.minFaceTemp);
                }
            }

            // auf Modul-Rahmenanteile prüfen
            double outsideMinTemperaturreplacement = 1e300;
            double insideMinTemperaturreplacement = 1e300;
            int outsideMinTemperaturePointIndexReplacement = -1;
            int insideMinTemperaturePointIndexReplacement = -1;
            // The replacement minimums found in the loop below are the values that go into the
            // results and into the f_Rsi formula. The inside minimum may also be lowered by the
            // frame correction.
            bool modulePortfolioCorrection = false;

            // Heat source entries are removed only after the loop, so the list stays unchanged
            // while SearchSector searches it for each line.
            List<BoundaryFlowEntry> heatFlowEntriesToDelete = new List<BoundaryFlowEntry>();

            // Innenseite Mindest-Flächentemperatur suchen
            // The f-value solver got the f-value lines (SubBoundaries, as the mesh hands them on for
            // SolverValue.FValue); their section numbers are the ones the flow entries carry.
            foreach (BoundaryLine node in this.mesh2D.SubBoundaries)
            {
                // Lines that have no matching flow entry are skipped completely, and they get no
                // lettering either.
                BoundaryFlowEntry flowLine = SearchSector(modulBoundaryFlowEntries, node); // BoundaryFlowEntry
                if (flowLine == null)
                {
                    continue;
                }

                BoundaryElement boundaryElement = node.Element as BoundaryElement;
                if (boundaryElement == null)
                {
                    // Entries belonging to heat sources are marked for removal, so they do not
                    // reach the result tables. Other elements that are not boundaries keep their
                    // entries.
                    if (node.Element is HeatSourceElement)
                    {
                        heatFlowEntriesToDelete.Add(flowLine);
                    }
                    continue;
                }
                
                BoundaryPropertries boundaryProperties = boundaryElement.BoundProps;
                if (boundaryProperties != null)
                {
                    // CalcMinTemperatur:
                    switch (boundaryProperties.BoundType)
                    {
                        case BoundaryType.inside:
                        case BoundaryType.insideFree:
                            FemVector coord = femHeat0.Extern_GetCoordinate(flowLine.minFaceTempNode);

                            // An inside candidate counts only when its node has coordinates and
                            // PointInCalcRegion is false, so nodes that touch only window zones
                            // are left out. Components 1 and 2 of the coordinate are used as x and
                            // y.
                            if ((coord != null) && (flowLine.minFaceTemp < insideMinTemperaturreplacement) && (this.PointInCalcRegion(coord[1], coord[2]) == false))
                            {
                                insideMinTemperaturreplacement = flowLine.minFaceTemp;
                                insideMinTemperaturePointIndexReplacement = flowLine.minFaceTempNode;
                            }
                            break;
                        case BoundaryType.outside:
                        case BoundaryType.outsideFree:
                            // Outside candidates are not filtered by region, so the lowest outside
                            // surface temperature wins.
                            if (flowLine.minFaceTemp < outsideMinTemperaturreplacement)
                            {
                                outsideMinTemperaturreplacement = flowLine.minFaceTemp;
                                outsideMinTemperaturePointIndexReplacement = flowLine.minFaceTempNode;
                            }
                            break;
                    }
                }
                
                // The heat flow lettering is set for every boundary line that has a flow entry,
                // even when the line has no boundary properties.
                boundaryElement.SetLetteringHeatflow(node.Line, flowLine.q);
            }

            if (this.PsiProps.ModuleCalcType == ePsiThermModuleCalcType.replacement) // replacement
            {
                if (this.PsiProps.ModuleFrameMat != ePsiThermModuleFrameMat.Beton)
                {
                    if (this.PsiProps.ModuleFrameTyp != default(ePsiThermModuleFrameTyp))
                    {
                        // The correction applies only to replacement modules whose frame material
                        // is not concrete and whose frame type is not the default, and only when
                        // the correction is below -0.01. Example: a minimum of 12.5 °C with a
                        // correction of -0.5 becomes 12.0 °C.
                        if (this.PsiProps.ModuleFRSiCorr < -0.01)
                        {
                            modulePortfolioCorrection = true;
                            insideMinTemperaturreplacement = insideMinTemperaturreplacement + this.PsiProps.ModuleFRSiCorr;
                        }
                    }
                }
            }

            // After this removal, heat source entries are missing from the helper values and from
            // the temperature search below.
            foreach (BoundaryFlowEntry flowline in heatFlowEntriesToDelete)
            {
                bool rr = modulBoundaryFlowEntries.Remove(flowline);
            }

            // Hilfswerte VerlustStrom und WärmeStrom eintragen
            SearchSector(modulBoundaryFlowEntries, this.resultsFValCalc.BoundaryListFValues);

            // Schreibt die Ergebnisse auf dem Protokollformular
            if (this.protoForm != null)
            {
                // All results and PsiProps values below are written only when a protocol form
                // exists.
                bool isConverged = true;
                double outerMinTemperatur = 0.0;
                double innerMinTemperatur = 0.0;
                SearchSector(modulBoundaryFlowEntries, ref isConverged, ref outerMinTemperatur, ref innerMinTemperatur);
                // The difference between the inside and outside boundary temperatures. It is the
                // denominator of the f_Rsi formula below.
                double diffMaxMin = innerMinTemperatur - outerMinTemperatur;

                this.resultsFValCalc.MinTemperatureInside = insideMinTemperaturreplacement;
                this.resultsFValCalc.MinTemperatureOutside = outsideMinTemperaturreplacement;
                // From here on, the inside minimum is the filtered and possibly corrected value,
                // not the plain minimum over positive-q entries.
                minTemperaturInside = insideMinTemperaturreplacement;

                // An index of -1 means no inside candidate was found. posOfMinTempInside then
                // keeps whatever value it had before.
                if (insideMinTemperaturePointIndexReplacement >= 0)
                {
                    FemVector fvInside = femHeat0.Extern_GetCoordinate(insideMinTemperaturePointIndexReplacement);
                    if (fvInside != null)
                    {
                        this.posOfMinTempInside = new Vector2(fvInside[1], fvInside[2]);
                    }
                }

                // The table texts start as the default text. They are replaced only when the frame
                // correction was applied.
                this.resultsFValCalc.Str_Tab1Corr = TF.L(29683);
                if (modulePortfolioCorrection == true)
                {
                    this.resultsFValCalc.Str_Tab1Corr = Strings.strFEMCalc97;
                    switch (this.PsiProps.ModuleFrameTyp) // Module Rahmenspezifisch
                    {
                        case ePsiThermModuleFrameTyp.Bruestung:
                            this.resultsFValCalc.Str_Tab1Place = Strings.strModuleParapet;
                            break;
                        case ePsiThermModuleFrameTyp.Laibung:
                            this.resultsFValCalc.Str_Tab1Place = Strings.strModuleWindowReveal;
                            break;
                        case ePsiThermModuleFrameTyp.Sturz:
                            this.resultsFValCalc.Str_Tab1Place = Strings.strModuleWindowLintel;
                            break;
                        default:
                            this.resultsFValCalc.Str_Tab1Place = TF.L(29683);
                            break;
                    }

                    switch (this.PsiProps.ModuleFrameMat) // Module Rahmenspezifisch
                    {
                        case ePsiThermModuleFrameMat.Holz_KST:
                            this.resultsFValCalc.Str_Tab1Mate = Strings.strModuleFrameMat1;
                            break;
                        case ePsiThermModuleFrameMat.Metall:
                            this.resultsFValCalc.Str_Tab1Mate = Strings.strModuleFrameMat2;
                            break;
                        default:
                            this.resultsFValCalc.Str_Tab1Mate = TF.L(29683);
                            break;
                    }
                    this.resultsFValCalc.Value_Tab1 = this.PsiProps.ModuleFRSiCorr;
                    this.protoForm.Writeln("");
                    this.protoForm.ResWrLn(TF.L(56315), TF.L(18564));
                    this.protoForm.Writeln("");
                    this.protoForm.Writeln(string.Format(TF.L(9003), Strings.strModuleFrameTyp, this.resultsFValCalc.Str_Tab1Place));
                    this.protoForm.Writeln(string.Format(TF.L(9003), Strings.strModuleFrameMat, this.resultsFValCalc.Str_Tab1Mate));
                    this.protoForm.Writeln(string.Format(Strings.strFEMCalc98, this.resultsFValCalc.Value_Tab1));
                }

                // Builds the protocol texts that name the points of the inside and outside minimum
                // temperatures from their node indices.
                string minFaceTempName = PrintGlobTempdiff(femHeat0, insideMinTemperaturreplacement, insideMinTemperaturePointIndexReplacement);
                string maxFaceTempName = PrintGlobTempdiff(femHeat0, outsideMinTemperaturreplacement, outsideMinTemperaturePointIndexReplacement);

                this.protoForm.Writeln("");
                this.protoForm.ResWrLn(TF.L(56428), TF.L(16224));
                this.protoForm.ResWrLn(TF.L(56493), TF.L(17143), minFaceTempName);
                this.protoForm.ResWrLn(TF.L(56532), TF.L(17168));
                this.protoForm.ResWrLn(TF.L(56591), TF.L(17216), maxFaceTempName);
                this.protoForm.ResWrLn(TF.L(56532), TF.L(17168));
                this.protoForm.Writeln("");
                this.protoForm.ResWrLn(TF.L(56630), TF.L(16249));

                // The temperature factor is computed only when the inside and outside temperatures
                // differ by more than 1e-6, which prevents a division by about zero.
                if (Math.Abs(diffMaxMin) > 0.000001)
                {
                    // The computed values are always kept in the FRsiCalc properties, whichever
                    // values are used below.
                    this.PsiProps.FRsiCalcTsi = minTemperaturInside;
                    this.PsiProps.FRsiCalcTe = outerMinTemperatur;
                    this.PsiProps.FRsiCalcTi = innerMinTemperatur;
                    this.PsiProps.FRsiCalcPosX = this.posOfMinTempInside.x;
                    this.PsiProps.FRsiCalcPosY = this.posOfMinTempInside.y;

                    // With the automatic option, the computed surface temperature is copied into
                    // the user property. Without it, the user value replaces the computed one in
                    // the formula.
                    if (this.PsiProps.FRsiAutoTsi == true)
                    {
                        this.PsiProps.FRsiTsi = minTemperaturInside;
                    }
                    else
                    {
                        minTemperaturInside = this.PsiProps.FRsiTsi;
                    }

                    // The same choice for the room and outside temperatures: the computed values
                    // are copied out, or the user values are used instead.
                    if (this.PsiProps.FRsiAutoTiTe == true)
                    {
                        this.PsiProps.FRsiTe = outerMinTemperatur;
                        this.PsiProps.FRsiTi = innerMinTemperatur;
                    }
                    else
                    {
                        outerMinTemperatur = this.PsiProps.FRsiTe;
                        innerMinTemperatur = this.PsiProps.FRsiTi;
                    }

                    this.protoForm.ResWrLn(TF.L(56770), TF.L(17241), string.Format(TF.L(56851), minTemperaturInside));
                    this.protoForm.ResWrLn(TF.L(56874), TF.L(17266), string.Format(TF.L(56851), innerMinTemperatur));
                    this.protoForm.ResWrLn(TF.L(56955), TF.L(17291), string.Format(TF.L(56851), outerMinTemperatur));
                    this.protoForm.Writeln("");

                    double limit = this.PsiProps.FRsiMinValue;
                    // f_Rsi = (θsi − θe) / (θi − θe). Example: θsi = 12.6, θe = −5, θi = 20 gives
                    // 17.6 / 25 = 0.704.
                    double calcFRsiValue = (minTemperaturInside - outerMinTemperatur) / (innerMinTemperatur - outerMinTemperatur);
                    string compare = TF.L(57036);

                    // The 0.00001 tolerance lets values just under the limit pass. With a limit of
                    // 0.7, a value of 0.69999 is not below 0.69999 and passes.
                    if (calcFRsiValue < limit - 0.00001)
                    {
                        compare = TF.L(57039);
                    }

                    this.protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(18216)), calcFRsiValue, compare, limit));
                    this.protoForm.Writeln(string.Format(TF.L(57042), new object[0]));
                    this.protoForm.Writeln("");

                    // The extra warning lines are written only when the comparison chose the
                    // failure marker.
                    if (compare == TF.L(57039))
                    {
                        this.protoForm.ResWrLn(TF.L(57151), TF.L(16274));
                        this.protoForm.Writeln("");
                    }

                    // The result object gets the temperatures and the factor that were actually
                    // used, which may be user values.
                    this.resultsFValCalc.CriticalTemperature = minTemperaturInside;
                    this.resultsFValCalc.RoomTemperature = innerMinTemperatur;
                    this.resultsFValCalc.OutsideTemperature = outerMinTemperatur;
                    this.resultsFValCalc.Value_f_Rsi = calcFRsiValue;
                    this.resultsFValCalc.Value_min_f_Rsi = this.PsiProps.FRsiMinValue;
                }
                else
                {
                    // When the inside and outside temperatures are equal, only a notice is
                    // written, and no f_Rsi result is stored.
                    this.protoForm.Writeln("");
                    this.protoForm.ResWrLn(TF.L(57297), TF.L(16299));
                }
            }
        }

        /// <summary>
        /// Writes three header lines and one line for each boundary flow entry. It writes nothing
        /// when no protocol form exists.
        /// </summary>
        private void FillCalcListView(List<BoundaryFlowEntry> modulBoundaryFlowEntries)
        {
            if (this.protoForm != null)
            {
                string strWand = TF.L(57479);
                string strFenster = TF.L(57588);

                this.protoForm.ResWrLn(TF.L(57703), TF.L(16324));
                this.protoForm.ResWrLn(TF.L(57734), TF.L(16349));
                this.protoForm.ResWrLn(TF.L(57876), TF.L(16397));

                foreach (BoundaryFlowEntry flowLine in modulBoundaryFlowEntries)
                {
                    // Entries of type 2 use the window format with section, type name, heat flow
                    // and length. All other entries also show temperature and relative surface.
                    if (flowLine.typ == 2)
                    {
                        string line2 = string.Format(strFenster, new object[] { flowLine.sec, flowLine.GetTypName(), flowLine.q, flowLine.len });
                        this.protoForm.Writeln(line2);
                    }
                    else
                    {
                        double relativeSurface = flowLine.rs;

                        // Relative surface values below the mesh's linear epsilon, negative ones
                        // included, are printed as 0.
                        if (relativeSurface < Mesh2D.mc_eps_lin)
                        {
                            relativeSurface = 0.0;
                        }

                        string line = string.Format(strWand, new object[] { flowLine.sec, flowLine.GetTypName(), flowLine.q, flowLine.len, flowLine.tem, relativeSurface });
                        this.protoForm.Writeln(line);
                    }
                }
            }
        }
    }
}
