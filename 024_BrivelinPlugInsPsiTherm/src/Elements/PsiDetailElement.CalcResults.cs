/*
 * Turns a solved 2D finite-element heat model into protocol text and stored results for this
 * element. WriteCalcResults reads the per-sector boundary flows from femHeat and prints them. It
 * divides the summed flow of inside boundaries by a temperature difference to get L2D. In module
 * mode it stores L2D in a module element; otherwise it subtracts U-value-section and module
 * contributions to reach psi. The SearchSector overloads match flow entries to boundary lines,
 * copy them into sorted result items, or find the temperature range. OutPutHeatflows and
 * DetermineConvergence report the change in total flow between two solutions, while
 * SearchMesh2DEvent turns mesher events into protocol lines; all of them share protoForm,
 * resultsPsiCalc, PsiProps and the thread culture's number format.
 */
#region Imports

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.Serialization;
using System.Text;
using System.Windows.Forms;
using A;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.PlugIns.PsiTherm.Mesh;
using Brivelin.PlugIns.PsiTherm.Printout;
using Brivelin.PlugIns.PsiTherm.Resources;
using DraraLio;
using DraraLio.Fem2DHeat;
using DraraLio.FemMath;

#endregion

namespace Brivelin.PlugIns.PsiTherm.Elements {
    #region Imports

    #region Class PsiDetailElement

    public partial class PsiDetailElement : AECElement, ICloneable, ISerializable, IPsiThermElement, IPsiDetailElement
    {
        #region Methoden


        /// <summary>
        /// Runs after femHeat holds a solution and fills resultsPsiCalc with Value_f_L2D, Value_L2D
        /// and the psi values. On the way it writes the protocol to protoForm and labels each
        /// boundary element with its heat flow. It can stop early at four points: no protoForm, a
        /// near-zero temperature difference, module mode, or no U-value sections. In each of these
        /// cases Value_Psi is left as it was.
        /// </summary>
        private void WriteCalcResults()
        {
            // One entry per boundary sector, carrying the sector number (sec), type (typ), flow
            // (q), length (len), temperature (tem) and surface resistance (rs); every later step
            // reads from this single list.
            List<DraraLio.Fem2DHeat.BoundaryFlowEntry> boundFlowList = femHeat.CalcBoundaryFlowList();

            // A stored base flow that is effectively zero (below 1e-4) is replaced by the solver's
            // HeatFlowPerMeter. This runs before the protoForm check, so it happens even when
            // nothing is printed.
            if (Math.Abs(resultsPsiCalc.TotalHeatFlowBase) < 0.0001)
                resultsPsiCalc.TotalHeatFlowBase = femHeat.HeatFlowPerMeter;

            // Changes the decimal digits of the current thread culture's number format in place,
            // when it is writable. The value is switched between 3 and 5 below and never restored,
            // so formatting elsewhere on this thread also sees the last setting.
            NumberFormatInfo nf = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat;
            if (!nf.IsReadOnly)
                nf.NumberDecimalDigits = 3;

            double totalHeatFlowBase = 0d;
            double totalHeatFlowConvergence = 0d;

            // Without a protocol form nothing after this point runs: no lettering on boundary
            // elements, no BoundaryListPsiValues and no L2D or psi results.
            if (protoForm == null)
                return;


            // Check for heat sources
            bool hasHeatSource = false;
            // Stops at the first HeatSourceElement found among the mesh zones; one is enough to
            // print the extra heat-source header.
            using (List<MeshZone>.Enumerator me = mesh2D.Modules.GetEnumerator())
            {
                while (me.MoveNext())
                {
                    if (me.Current.Element is Elements.SuperElements.HeatSourceElement)
                    {
                        hasHeatSource = true;
						break;
                    }
                }
            }


            if (hasHeatSource)
            {
                protoForm.Writeln(""); // Leerzeile
                protoForm.ResWrLn(TF.L(58018), TF.L(18389));
                protoForm.Writeln(""); // Leerzeile
            }

            string writeProRow = TF.L(57479);
            string writeProRow2 = TF.L(57588);
            protoForm.ResWrLn(TF.L(58158), TF.L(16397));
            protoForm.ResWrLn(TF.L(57734), TF.L(16422));
            protoForm.ResWrLn(TF.L(57876), TF.L(16447));

            double totalHeatFlowAdiabat = 0;

            bool bBCFound = false;
            using (List<BoundaryFlowEntry>.Enumerator me = boundFlowList.GetEnumerator())
            {
                while (me.MoveNext())
                {
                    BoundaryFlowEntry be = me.Current;
                    string writeProRow3;
                    // Flux-type entries are the ones later marked IsAdiabat. They are printed with
                    // the shorter row format, which has no temperature or resistance, and are left
                    // out of every running total.
                    if (be.typ == ConditionFlux)
                    {
                        writeProRow3 = string.Format(writeProRow2, new Object[]
                                                                       {
                                                                           be.sec, be.GetTypName(), be.q, be.len
                                                                       });
                        protoForm.Writeln(writeProRow3);
                    }
                    else
                    {
                        // Resistances below 0.0051 are printed as 0. The unrounded be.rs is still
                        // used for the adiabat test below.
                        double rsi = be.rs;
                        if (rsi < 0.0051)
                            rsi = 0.0;
                        writeProRow3 = string.Format(writeProRow, new Object[]
                                                                      {
                                                                          be.sec, be.GetTypName(), be.q, be.len, be.tem,
                                                                          rsi
                                                                      });
                        protoForm.Writeln(writeProRow3);
                        // The base total sums all non-flux flows, signed. The convergence total
                        // only takes flows above 1e-8, so with flows of +12 and -12 the base total
                        // is 0 while the convergence total is 12.
                        totalHeatFlowBase += be.q;
                        if (be.q > 0.00000001)
                        {
                            totalHeatFlowConvergence += be.q;
                            if (be.rs > 0.0051)
                                totalHeatFlowAdiabat += be.q;
                        }
                    }
                    // Any temperature-type sector suppresses the base-total line printed after the
                    // table.
                    if (be.typ == ConditionTemperature)
                        bBCFound = true;
                }
            }

            double GetRsFactor = 0.0;

            // Walks every mesh boundary line and joins it to its flow entry by sector number.
            // Lines without a sector, without a matching entry, or whose element is not a
            // BoundaryElement are skipped, and those skipped lines get no lettering.
            foreach (BoundaryLine node in mesh2D.Boundaries)
            {
                BoundaryFlowEntry be = SearchSector(boundFlowList, node);


                if (be == null)
                    continue;


                if (!(node.Element is Boundarys.BoundaryElement))
                    continue;


                Boundarys.BoundaryElement bElement = (node.Element as Boundarys.BoundaryElement);


                if (bElement == null)
                    continue;


                Boundarys.BoundaryPropertries bp = bElement.BoundProps;


                // A boundary element without properties still gets its flow lettering but cannot
                // count as an inside boundary.
                if (bp == null)
                {
                    bElement.SetLetteringHeatflow(node.Line, be.q);
                    continue;
                }


                // Only inside and insideFree boundaries with a positive flow and a resistance
                // above 0.0051 add to GetRsFactor. Each boundary line adds its own matched entry's
                // q.
                switch (bp.BoundType)
                {
                    case BoundaryType.inside:
                    case BoundaryType.insideFree:
                        if (be.q > 0.00000001 && be.rs > 0.0051)
                            GetRsFactor += be.q;
                        break;
                }
                bElement.SetLetteringHeatflow(node.Line, be.q);
            }

            // The adiabat total used for L2D is the inside-boundary sum from the loop above, which
            // replaces the value built up in the first table loop.
            totalHeatFlowAdiabat = GetRsFactor;

            // Appends a copy of every flow entry to the stored psi boundary list and sorts that
            // whole list by sector number.
            SearchSector(boundFlowList, resultsPsiCalc.BoundaryListPsiValues);

            // Number of digits for result
            if (!nf.IsReadOnly)
                nf.NumberDecimalDigits = 5;

            // Printed with five decimals, because the number format was just switched to 5 digits.
            if (!bBCFound)
                protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(17887)), totalHeatFlowBase));

            protoForm.Writeln(""); // Leerzeile
            protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(17912)), totalHeatFlowConvergence));
            protoForm.Writeln(""); // Leerzeile
            protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(17937)), totalHeatFlowAdiabat));
            protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(17962))));

            // Collected here, before the mode check, because the U-value count decides the later
            // early return.
            BaseObjectCollList uValues = GetUlist();

            // Outside module mode a header for the psi part of the protocol is added before the
            // temperature difference.
            if (PsiProps.Modus != ePsiThermModus.psiTherm_Module)
            {
                protoForm.Writeln(""); // Leerzeile
                protoForm.ResWrLn(TF.L(58211), TF.L(16472));
                protoForm.Writeln(TF.L(58252));
            }


            double deltaTem = 1;

            // Any type other than din4108 or freeDefination falls into the automatic branch. That
            // branch takes the spread of temperatures over temperature and convection sectors; for
            // example, sectors at 20 and -5 give 25. If no such sector exists, min and max both
            // stay 0, deltaTem is 0, and the method leaves at the zero check below.
            switch (PsiProps.CalcPsiDeltaTemType)
            {
                case ePsiThermTypeOfDeltaTemperature.automatic:
                default:
                    {
                        double minTem, maxTem;
                        maxTem = 0;
                        // Starts true so that SearchSector seeds min and max from the first
                        // qualifying entry instead of from the 0 preset.
                        bool all = true;
                        minTem = maxTem;
                        SearchSector(boundFlowList, ref all, ref minTem, ref maxTem);
                        deltaTem = maxTem - minTem;
                        break;
                    }
                case ePsiThermTypeOfDeltaTemperature.din4108:
                    deltaTem = 25;
                    break;

                case ePsiThermTypeOfDeltaTemperature.freeDefination:
                    deltaTem = PsiProps.CalcPsiDeltaTemValue;
                    break;
            }


            // Number of digits for result
            if (!nf.IsReadOnly)
                nf.NumberDecimalDigits = 3;

            double meters = 1.0;
            protoForm.Writeln(""); // Leerzeile

            protoForm.ResWrLn(TF.L(58293), TF.L(16597));
            protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(17987)), deltaTem));


            double totalHeatFlow_conv = 0;
            // Guards the division. For example, an adiabat total of 10 with deltaTem 20 gives L2D
            // = 0.5; meters is fixed at 1 and only scales the value and is stored as Value_f_L2D.
            if (Math.Abs(deltaTem) > 0.000001)
            {
                totalHeatFlow_conv = totalHeatFlowAdiabat / deltaTem * meters;
                protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(18035)), totalHeatFlow_conv));
                protoForm.Writeln(string.Format(TF.L(58443)));
                resultsPsiCalc.Value_f_L2D = meters;
                resultsPsiCalc.Value_L2D = totalHeatFlow_conv;
            }
            else
            {
                // The temperature difference is effectively zero: a message is printed and the
                // method returns without writing Value_L2D or any psi value.
                protoForm.ResWrLn(TF.L(58552), TF.L(16622));
                protoForm.Writeln(""); // Leerzeile
                return;
            }



            // In module mode this element's result becomes a property of its module element, and
            // the psi calculation further down is not done.
            if (PsiProps.Modus == ePsiThermModus.psiTherm_Module)
            {
                PsiModuleElement pe = GetModuleElement();
                if (pe != null)
                {
                    pe.BoundContur = BoundContur;
                    PsiModuleProperties props = pe.PsiModuleProperties;
                    // Creates and attaches module properties when the module element has none, so
                    // the values below always have a place to go.
                    if (props == null)
                    {
                        props = new PsiModuleProperties(typeof (PsiModuleElement), (int) ePsiThermModus.psiTherm_Module);
                        pe.Properties.Add(props);
                    }

                    props.Version = TF.L(9572);
                    props.L2D_mod_window = totalHeatFlow_conv;
                    BBox2 bb = pe.BoundContur.GetBBox();
                    // The module length is the larger side of the contour's bounding box; a 1.2 by
                    // 0.8 box gives 1.2.
                    props.L_mod_window = Math.Max(bb.Height, bb.Width);
                    props.Name = PsiProps.GenePosNum;
                    props.Description = PsiProps.GenePosName1;
                    props.ModuleCalcType = PsiProps.ModuleCalcType;
                    // The version text set above is cleared when PsiTherm.ah is below 5.
                    if (PsiTherm.ah < 5)
                        props.Version = "";
                }
                return;
            }


            // Create moduleSymbols
            List<PsiModuleSymbol> moduleSymbols = CollectModuleSymbols(Foil.BaseObjectList);


            // Number of digits for result
            if (!nf.IsReadOnly)
                nf.NumberDecimalDigits = 3;

            // Psi needs at least one U-value section. Without one the method stops after a
            // message, and Value_L2D stays stored.
            if (uValues.Count < 1)
            {
                protoForm.ResWrLn(TF.L(58708), TF.L(16497));
                protoForm.Writeln(""); // Leerzeile
                return;
            }
            protoForm.Writeln(""); // Leerzeile
            protoForm.ResWrLn(TF.L(58886), TF.L(16547));
            protoForm.ResWrLn(TF.L(59078), TF.L(16572));
            protoForm.ResWrLn(TF.L(59260), TF.L(16068));
            int nr = 1;

            // Sections are numbered from 1 in the order GetUlist returns them, which is their
            // order in the Foil object list.
            foreach (UValueSectionElement u in uValues)
            {
                string strUValSection = string.Format(TF.L(59273), new Object[]
                                                                       {
                                                                           nr,
                                                                           u.UValProps.Lettering,
                                                                           u.UValProps.UValueLenght,
                                                                           u.UValProps.
                                                                           UValue,
                                                                           u.UValProps.GetFxName(),
                                                                           u.UValProps.FxValue
                                                                       });
                protoForm.Writeln(strUValSection);
                nr++;
            }

            protoForm.Writeln(TF.L(9798));
            if (moduleSymbols.Count > 0)
            {
                protoForm.ResWrLn(TF.L(59394), TF.L(15987));
                protoForm.ResWrLn(TF.L(59519), TF.L(16014));
                protoForm.ResWrLn(TF.L(59260), TF.L(16068));
                nr = 1;
                using (List<PsiModuleSymbol>.Enumerator lI = moduleSymbols.GetEnumerator())
                {
                    while (lI.MoveNext())
                    {
                        PsiModuleSymbol m = lI.Current;
                        string o = m.GetDescription((int)SymbolText.fullWithUnits);
                        PsiModuleProperties cp = m.PsiModuleProperties;
                        string strFemCalc = Strings.strFEMCalc102;
                        // Attachment modules are listed with 0 for L2D and L_x and are also left
                        // out of the psi sum below.
                        if (!cp.IsAttachment)
                        {
                            string r = string.Format(strFemCalc,
                                                     new Object[]
                                                         {nr, o, cp.L2D_mod_window, cp.L_mod_window, cp.L_x});
                            protoForm.Writeln(r);
                        }
                        else
                        {
                            string r = string.Format(strFemCalc,
                                                     new Object[]
                                                         {nr, o, 0.0, cp.L_mod_window, 0.0});
                            protoForm.Writeln(r);
                        }
                        nr++;
                    }
                }
            }
            protoForm.Writeln(TF.L(9798));

            // Number of digits for result
            if (!nf.IsReadOnly)
                nf.NumberDecimalDigits = 3;

            // Psi starts from L2D, and each U-value section and non-attachment module then
            // subtracts its share.
            double psiRechn = totalHeatFlow_conv;
            double psiRechnErs = 0;
            double psiRefDetail = 0;
            double psiRefErsatz = 0;
            protoForm.Writeln(""); // Leerzeile
            protoForm.Writeln(string.Format(Strings.strFEMCalc81a, totalHeatFlow_conv));
            foreach (UValueSectionElement u in uValues)
            {
                // A section removes U·l·F. For example, U 0.5, length 1.2 and F 1.0 give -0.6.
                double lpsi = (-u.UValProps.UValue*u.UValProps.UValueLenght*u.UValProps.FxValue);
                protoForm.Writeln(string.Format(Strings.strFEMCalc81b,
                                                u.UValProps.UValue, u.UValProps.UValueLenght,
                                                u.UValProps.FxValue, lpsi));
                psiRechn += lpsi;
            }
            using (List<PsiModuleSymbol>.Enumerator lI_2 = moduleSymbols.GetEnumerator())
            {
                while (lI_2.MoveNext())
                {
                    PsiModuleProperties m = lI_2.Current.PsiModuleProperties;
                    if (!m.IsAttachment)
                    {
                        // A module removes its L2D scaled by (L + L_x)/L. For example, L2D 0.4, L
                        // 1.0 and L_x 0.25 give -0.4·1.25 = -0.5.
                        double lpsi = (-m.L2D_mod_window*(m.L_mod_window + m.L_x)/m.L_mod_window);
                        protoForm.Writeln(string.Format(Strings.strFEMCalc81c,
                                                        m.L2D_mod_window, m.L_mod_window, m.L_x,
                                                        m.L_mod_window, lpsi));
                        psiRechn += lpsi;
                    }
                }
            }

            if (!nf.IsReadOnly)
                nf.NumberDecimalDigits = 3;
            protoForm.Writeln(string.Format(TF.L(59646)));

            ePsiThermModuleCalcType ModuleCalcType = PsiProps.ModuleCalcType;

            // In replacement mode the sum so far is kept as the replacement psi, and the final psi
            // adds the difference of the two reference values. For example, 0.10 + (0.08 - 0.05) =
            // 0.13.
            if (ModuleCalcType == ePsiThermModuleCalcType.replacement)
            {
                psiRechnErs = psiRechn;
                psiRefDetail = PsiProps.ModulePsiRefDet;
                psiRefErsatz = PsiProps.ModulePsiRefErs;
                protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(18414)), psiRechnErs));
                protoForm.Writeln("");
                protoForm.Writeln("");
                protoForm.Writeln(ResourceHelper.GetString(TF.L(18439)));
                protoForm.Writeln("");
                psiRechn = psiRechnErs + (PsiProps.ModulePsiRefDet - PsiProps.ModulePsiRefErs);
                protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(18464)),
                                                psiRechnErs, PsiProps.ModulePsiRefDet, PsiProps.ModulePsiRefErs,
                                                psiRechn));
                protoForm.Writeln(ResourceHelper.GetString(TF.L(18489)));
                protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(18414)), psiRechnErs));
                protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(18514)), PsiProps.ModulePsiRefErs));
                protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(18539)), PsiProps.ModulePsiRefDet));
                protoForm.Writeln("");
            }
            else
            {
                protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(18060)), psiRechn));
                protoForm.Writeln(""); // Leerzeile
            }
            // Outside replacement mode the three replacement fields are stored as 0, so older
            // values from an earlier run do not survive.
            resultsPsiCalc.Value_Psi_rechn_ers = psiRechnErs;
            resultsPsiCalc.Value_Psi_ref_det = psiRefDetail;
            resultsPsiCalc.Value_Psi_ref_Ers = psiRefErsatz;
            resultsPsiCalc.Value_Psi = psiRechn;
        }

        /// <summary>
        /// Copies each flow entry into a new BoundaryItem, appending to whatever items already
        /// holds. It then sorts the whole list by Number with a Shell sort whose gap halves each
        /// pass: 5 items give gaps 2 and then 1, and 0 or 1 items are left as they are.
        /// </summary>
        private static void SearchSector(List<DraraLio.Fem2DHeat.BoundaryFlowEntry> flowList, BaseList<BoundaryItem> items)
        {
            using (List<DraraLio.Fem2DHeat.BoundaryFlowEntry>.Enumerator flowEnum = flowList.GetEnumerator())
            {
                while (flowEnum.MoveNext())
                {
                    DraraLio.Fem2DHeat.BoundaryFlowEntry entry = flowEnum.Current;
                    BoundaryItem bi = new BoundaryItem();
                    bi.HeatFlow_q = entry.q;
                    bi.Length = entry.len;
                    bi.Number = entry.sec;
                    bi.Rs = entry.rs;
                    bi.Temperature = entry.tem;
                    bi.Typ = entry.GetTypName();
                    // An entry counts as adiabatic exactly when its type is the flux condition.
                    bi.IsAdiabat = (entry.typ == ConditionFlux);
                    items.Add(bi);
                }
            }
            int count = items.Count;

            for (int step = count/2; step > 0; step /= 2)
            {
                for (int i = step; i < count; i++)
                {
                    int j = i - step;
                    // Gapped insertion step: a larger Number is moved down by one gap until order
                    // holds at that gap. Equal numbers are never swapped.
                    while (j >= 0 && items[j].Number > items[j + step].Number)
                    {
                        int other = j + step;
                        BoundaryItem p = items[j];
                        items[j] = items[other];
                        items[other] = p;
                        j -= step;
                    }
                }
            }
        }


        /// <summary>
        /// Returns only UValueSectionElement objects from the Foil list that have UValProps, in
        /// list order. An empty result makes WriteCalcResults skip the psi part.
        /// </summary>
        internal BaseObjectCollList GetUlist()
        {
            BaseObjectCollList uValues = new BaseObjectCollList();
            foreach (BaseObject o in Foil.BaseObjectList)
            {
                if (o is UValueSectionElement)
                {
                    if ((o as UValueSectionElement).UValProps != null)
                        uValues.Add(o);
                }
            }
            return uValues;
        }

        /// <summary>
        /// Widens minTem and maxTem to cover the temperatures of temperature and convection
        /// entries; all other types are ignored. The caller passes first as true to seed both
        /// values from the first match. Once a match is found, first is false after the call, so a
        /// second call continues the range instead of restarting it.
        /// </summary>
        private static void SearchSector(List<DraraLio.Fem2DHeat.BoundaryFlowEntry> flowList,
                                         ref bool first, ref double minTem, ref double maxTem)
        {
            using (List<DraraLio.Fem2DHeat.BoundaryFlowEntry>.Enumerator flowEnum = flowList.GetEnumerator())
            {
                while (flowEnum.MoveNext())
                {
                    DraraLio.Fem2DHeat.BoundaryFlowEntry entry = flowEnum.Current;
                    if (entry.typ != ConditionTemperature && entry.typ != ConditionConvection)
                        continue;
                    if (first)
                    {
                        minTem = maxTem = entry.tem;
                        first = false;
                        continue;
                    }
                    minTem = Math.Min(minTem, entry.tem);
                    maxTem = Math.Max(maxTem, entry.tem);
                }
            }
        }

#pragma warning disable 1591

        #region Ausgabe der Wärmestroms

        /// <summary>
        /// Prints the base and convergence totals together with the rounded deviation, and copies
        /// them into whichever of resultsPsiCalc and resultsFValCalc exist. It returns whether the
        /// deviation is within the configured limit plus 0.025.
        /// </summary>
        private bool OutPutHeatflows(bool isFinal, double heatFlowBase, double heatFlowConvergence, ref double convergence)
        {
            // Tested on the unrounded value, before convergence is rounded below. With limit 1.0,
            // -1.02 passes and -1.04 fails, yet -1.04 is later printed as 1.0.
            bool converged = Math.Abs(convergence) <= PsiProps.CalcLimitConvergence + 0.025;
            string kindOfHeatflows = "";
            // isFinal only chooses the label text; the numbers are handled the same way either
            // way.
            if (!isFinal)
                kindOfHeatflows = ResourceHelper.GetString(TF.L(17316));
            else
                kindOfHeatflows = ResourceHelper.GetString(TF.L(17341));

            if (protoForm != null)
            {
                protoForm.Writeln("");
                protoForm.Writeln(kindOfHeatflows + TF.L(29850));
                protoForm.ResWrLn(TF.L(59763), TF.L(17366), Math.Round(heatFlowBase, 3).ToString());
                protoForm.ResWrLn(TF.L(59840), TF.L(17391), Math.Round(heatFlowConvergence, 3).ToString());

                // Writes the rounded absolute value back through ref, so the caller sees 1.0
                // instead of -1.04.
                convergence = Math.Round(Math.Abs(convergence), 1);
                protoForm.Writeln("");

                if (converged)
                {
                    protoForm.ResWrLn(TF.L(59917), TF.L(17441), convergence.ToString() + TF.L(59952) +
                                                                PsiProps.CalcLimitConvergence.ToString());
                    protoForm.ResWrLn(TF.L(59961), TF.L(17489));
                    protoForm.Writeln("");
                }
                else
                {
                    protoForm.ResWrLn(TF.L(59917), TF.L(17441),
                                      convergence.ToString() + TF.L(60034) + PsiProps.CalcLimitConvergence.ToString() +
                                      ResourceHelper.GetString(TF.L(18266)));
                    protoForm.ResWrLn(TF.L(59961), TF.L(17489));
                    protoForm.Writeln("");
                }
            }

            if (resultsPsiCalc != null)
            {
                resultsPsiCalc.TextKindOfHeatflows = kindOfHeatflows;
                resultsPsiCalc.TotalHeatFlowBase = heatFlowBase;
                resultsPsiCalc.TotalHeatFlowConvergence = heatFlowConvergence;
                resultsPsiCalc.ConvergenzInPerCent = Math.Round(Math.Abs(convergence), 1);
            }

            if (resultsFValCalc != null)
            {
                resultsFValCalc.TextKindOfHeatflows = kindOfHeatflows;
                resultsFValCalc.TotalHeatFlowBase = heatFlowBase;
                resultsFValCalc.TotalHeatFlowConvergence = heatFlowConvergence;
                resultsFValCalc.ConvergenzInPerCent = Math.Round(Math.Abs(convergence), 1);
            }

            return converged;
        }

        #endregion

        /// <summary>
        /// Compares two solutions by summing the positive boundary flows of each. When the current
        /// sum is below 1e-4, or when a temperature boundary exists, the solvers' HeatFlowPerMeter
        /// is used for both instead. deviation is the percentage change from previous to current;
        /// 10.2 against 10.0 gives 2.0.
        /// </summary>
        private static HeatConduction2D DetermineConvergence(HeatConduction2D previous, HeatConduction2D current, out double currentHeatFlow,
                                                             out double previousHeatFlow, out double deviation, out bool usedHeatFlowPerMeter)
        {
            usedHeatFlowPerMeter = false;
            List<DraraLio.Fem2DHeat.BoundaryFlowEntry> currentList = current.CalcBoundaryFlowList();
            List<DraraLio.Fem2DHeat.BoundaryFlowEntry> previousList = previous.CalcBoundaryFlowList();

            currentHeatFlow = 0;
            previousHeatFlow = 0;
            bool hasTemperatureBoundary = false;
            using (List<DraraLio.Fem2DHeat.BoundaryFlowEntry>.Enumerator flowEnum = currentList.GetEnumerator())
            {
                while (flowEnum.MoveNext())
                {
                    DraraLio.Fem2DHeat.BoundaryFlowEntry entry = flowEnum.Current;
                    if (entry.q > 0.0)
                        currentHeatFlow += Math.Abs(entry.q);

                    // A convection sector whose resistance is below Mesh2D.mc_eps_lin is treated
                    // like a fixed-temperature sector here.
                    if (entry.typ == ConditionTemperature ||
                        (entry.rs < Mesh2D.mc_eps_lin && entry.typ == ConditionConvection))
                        hasTemperatureBoundary = true;
                }
            }
            // Only the current list decides hasTemperatureBoundary; the previous list only
            // contributes its flow sum.
            using (List<DraraLio.Fem2DHeat.BoundaryFlowEntry>.Enumerator flowEnum = previousList.GetEnumerator())
            {
                while (flowEnum.MoveNext())
                {
                    DraraLio.Fem2DHeat.BoundaryFlowEntry entry = flowEnum.Current;
                    if (entry.q > 0.0)
                        previousHeatFlow += Math.Abs(entry.q);
                }
            }

            if (currentHeatFlow < 0.0001 || hasTemperatureBoundary)
            {
                usedHeatFlowPerMeter = true;
                currentHeatFlow = current.HeatFlowPerMeter;
                previousHeatFlow = previous.HeatFlowPerMeter;
            }
            deviation = (currentHeatFlow/previousHeatFlow - 1.0)*100;
            return null;
        }

        /// <summary>
        /// A negative nodeIndex returns the plain default text. Otherwise the text shows the
        /// difference rounded to two places (0.125 becomes 0.13, since midpoints round away from
        /// zero) and the node's vector components 1 and 2, each rounded to three places.
        /// </summary>
        private static string PrintGlobTempdiff(HeatConduction2D heat, double tempDiff, int nodeIndex)
        {
            string text = ResourceHelper.GetString(TF.L(18166));
            if (nodeIndex >= 0)
            {
                double rounded = Math.Round(tempDiff, 2, MidpointRounding.AwayFromZero);
                text = string.Format(TF.L(60041), rounded);
                FemVector vect = heat.Extern_GetCoordinate(nodeIndex);
                text += ResourceHelper.GetString(TF.L(18191));
                text += string.Format(TF.L(60062), Math.Round(vect[1], 3), Math.Round(vect[2], 3));
            }
            return text;
        }

        /// <summary>
        /// Returns the first flow entry whose sector matches the node's BoundaryNumber, or null. A negative BoundaryNumber
        /// means the node has no sector.
        /// </summary>
        private static BoundaryFlowEntry SearchSector(List<DraraLio.Fem2DHeat.BoundaryFlowEntry> flowList, BoundaryLine node)
        {
            if (node.BoundaryNumber < 0)
                return null;

            BoundaryFlowEntry found;
            found = null;
            using (List<DraraLio.Fem2DHeat.BoundaryFlowEntry>.Enumerator flowEnum = flowList.GetEnumerator())
            {
                while (flowEnum.MoveNext())
                {
                    DraraLio.Fem2DHeat.BoundaryFlowEntry entry = flowEnum.Current;
                    if (entry.sec == node.BoundaryNumber)
                    {
                        found = entry;
                        break;
                    }
                }
            }

            return found;
        }

        /// <summary>
        /// Writes protocol lines for progress events from the mesher and solver, chosen by the
        /// event's description. Nothing happens when there is no protoForm, and unknown
        /// descriptions are ignored.
        /// </summary>
        private void SearchMesh2DEvent(Mesh2DEventArgs args)
        {
            if (protoForm == null)
                return;


            string description = args.description;
            // The switch goes by a hash of the description, and each case then compares the full
            // text, so a hash match alone never triggers output.
            switch (TextHash.Compute(description))
            {
                case 1828464796:
                    if (description == TF.L(31940))

                    {
                        // The unboxing cast expects data to be a boxed int and throws
                        // InvalidCastException for any other value.
                        int count = (int) args.data;
                        protoForm.ResWrLn(TF.L(60113), TF.L(16095), count.ToString());
                    }
                    break;

                case 3738358536:
                    if (description == TF.L(31975))

                    {
                        string text = args.data as string;


                        // Text events without string data write nothing.
                        if (text == null)
                            break;

                        protoForm.Writeln(text);
                    }
                    break;

                case 3561998511:
                    if (description == TF.L(53913))

                    {
                        protoForm.ResWrLn(TF.L(60174), TF.L(16670));
                    }
                    break;

                case 547283539:
                    if (description == TF.L(53944))

                    {
                        protoForm.ResWrLn(TF.L(60233), TF.L(16695));
                        protoForm.Writeln(""); // Leerzeile
                    }
                    break;

                case 1774895894:
                    if (description == TF.L(32571))

                    {
                        protoForm.ResWrLn(TF.L(60314), TF.L(16720));
                    }
                    break;

                case 1126573528:
                    if (description == TF.L(32608))

                    {
                        protoForm.ResWr(TF.L(55570), TF.L(17564));
                        // The element and node counts come from the HeatConduction2D passed in
                        // data.
                        HeatConduction2D hc = args.data as HeatConduction2D;
                        protoForm.ResWrLn(TF.L(55585), TF.L(17093),
                                          hc.CntElements.ToString());
                        protoForm.ResWrLn(TF.L(55640), TF.L(17118),
                                          hc.CntNodes.ToString());
                        protoForm.Writeln(""); // Leerzeile
                    }
                    break;

                case 3289243547:
                    if (description == TF.L(53829))

                    {
                        protoForm.ResWrLn(TF.L(60407),
                                          TF.L(16745));
                    }
                    break;

                case 2511687303:
                    if (description == TF.L(53868))

                    {
                        protoForm.ResWr(TF.L(60478), TF.L(17614));
                    }
                    break;

                case 370680184:
                    if (description == TF.L(31524))

                    {
                        protoForm.ResWrLn(TF.L(60499),
                                          TF.L(16770));
                    }
                    break;

                case 638866498:
                    if (description == TF.L(32123))

                    {
                        Mesh2D mesh = args.sender as Mesh2D;
                        // A mesh with at least LIMIT_WARNING_FOR_VERY_LARGE_SYSTEMS elements
                        // triggers the large-system warning. Otherwise only the element count is
                        // printed.
                        if ((ulong) mesh.Elements.Count > PsiTherm.LIMIT_WARNING_FOR_VERY_LARGE_SYSTEMS - 1)
                        {
                            protoForm.Writeln(""); // Leerzeile
                            protoForm.Writeln(TF.L(60558));
                            protoForm.Writeln(""); // Leerzeile
                            protoForm.ResWrLn(TF.L(60710), TF.L(16795));
                            protoForm.Writeln(""); // Leerzeile
                            protoForm.Writeln(TF.L(60558));
                            protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(17812)), (int) PsiTherm.LIMIT_WARNING_FOR_VERY_LARGE_SYSTEMS));
                            protoForm.Writeln(string.Format(ResourceHelper.GetString(TF.L(17837))));
                            protoForm.Writeln(""); // Leerzeile
                            protoForm.Writeln(TF.L(60558));
                            protoForm.Writeln(""); // Leerzeile

                            // For very large meshes the drawing switches to the FEM mesh view with
                            // its elements shown.
                            PsiProps.SetDrawingElementsModus((int) ePsiThermDrawElementModus.FEM_Mesh);
                            PsiProps.DrawFEMElements = true;

                            // Rewrites the event args in place, so code that reads the same args
                            // object after this handler sees the other description and the limit
                            // as data.
                            args.description = TF.L(32176);
                            args.data = (int) PsiTherm.LIMIT_WARNING_FOR_VERY_LARGE_SYSTEMS;
                        }
                        else
                        {

                            protoForm.ResWrLn(TF.L(60749), TF.L(17762),
                                              (string.Concat(mesh.Elements.Count.ToString(), ResourceHelper.GetString(TF.
                                                                                                                L(17787)))));
                        }
                    }
                    break;

                case 2019960313:
                    if (description == TF.L(32503))

                    {
                        protoForm.ResWrLn(TF.L(60782),
                                          TF.L(16820));
                    }
                    break;

                case 357061397:
                    if (description == TF.L(32534))

                    {
                        protoForm.ResWr(TF.L(55570), TF.L(17564));
                    }
                    break;

                case 2517326027:
                    if (description == TF.L(32433))

                    {
                        protoForm.ResWr(TF.L(60829), TF.L(17639));
                    }
                    break;
            }
        }



#pragma warning restore 1591

        #endregion
    }

    #endregion

    #endregion
}
