/*
 * Runs the thermal calculation for the detail element found in a view, and routes events from the
 * main control to redraw, mesh, file-export, isotherm, heat-flow and output actions. Calculate
 * locates the detail in the view's foil, copies position lettering into module properties, picks
 * an external or FEM path from CalcType and the static ag value, then makes sure each
 * result-display child element exists before redrawing. OnClicked and OnCommand take the main
 * control from the event, look the detail up again from its view's foil, call the matching detail
 * method and redraw. ShowOutput checks that results exist, may ask for office address data, then
 * hands off to the export controller by button string. Exceptions in these paths are logged at
 * debug level and not rethrown.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.ComponentModel;
using Brivelin.DalraVel;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Licensing;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.CyAEC;
using DraraLio;
using DraraLio.FVM;

using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Text;
using Brivelin.PlugIns.PsiTherm.Forms;

using Brivelin.PlugIns.PsiTherm.Forms.FuExport;

using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm
{
	public partial class PsiTherm : Brivelin.DalraVel.IPlugIn, Brivelin.CyCore.Licensing.ILicenseComponent, Brivelin.CyCore.Licensing.ILicenseComponentDialog, IPsiTherm
	{
        #region Alle Modi 

        /// <summary>
        /// Adds the five mode constants together; this equals their bitwise union only if each
        /// constant is a distinct single bit, because addition carries where bits overlap and |
        /// would not.
        /// </summary>
        internal static ulong AllModes
        {
            get
            {
                ulong result = 0;

                result += PsiThermModulList;
                result += PsiThermModulStartDualWlg;
                result += PsiThermSRVSchnellwsSnitfullung;
                result += PsiThermDIV32157;
                result += PsiThermPsiPhysikalisch;

                return result;
            }
        }

        #endregion Alle Modi 

        /// <summary>
        /// Returns true only when a calculation result exists whose total base heat flow exceeds
        /// 0.001. It returns false for a null view or document, a failed aom check, a missing
        /// detail, or any exception.
        /// </summary>
        internal bool Calculate(IView iv, bool isGenerator, bool isBHKW)
        {
            if (iv == null || iv.Document == null)
                return false;

            // Checked before the try block, so a false result leaves the document untouched.
            if (!this.aom(true))
                return false;

            try
            {
                // The foil is cast to BGroup and then tried as BView2D; if it is not a BView2D,
                // the property access throws and the handler below returns false.
                PsiDetailElement detail = PsiDetailElement.Find(((BGroup)iv.ViewMap.ViewFoil as BView2D).BaseObjectList);

                if (detail == null)
                {
                    MessageBox.Show(ResourceHelper.GetString(RID.Keine_Anschlussdetail_vorhanden));
                    return false;
                }

                if (detail.PsiProps.Modus == ePsiThermModus.psiTherm_Module)
                {
                    PsiModuleElement ele = detail.GetModuleElement();

                    if (ele != null)
                    {
                        // The user is asked for lettering only when the number or the first name
                        // is empty; the values copied below may still be empty if that edit leaves
                        // them so.
                        if (string.IsNullOrEmpty(detail.PsiProps.GenePosNum) || string.IsNullOrEmpty(detail.PsiProps.GenePosName1))
                            PsiTherm.EditPositionLettering(detail.PsiProps);

                        PsiModuleProperties mp = ele.PsiModuleProperties;

                        // Module properties are created and attached when missing, so later reads
                        // of PsiModuleProperties find the name and description set here.
                        if (mp  == null)
                        {
                            mp = new PsiModuleProperties(typeof(PsiModuleElement), 0);
                            ele.Properties.Add(mp);
                        }

                        mp.Name = detail.PsiProps.GenePosNum;
                        mp.Description = detail.PsiProps.GenePosName1;
                    }
                }

                // The generator path clears the FEM flag and goes straight to ExternCalc, skipping
                // the CalcType switch and every dialog.
                if (isGenerator)
                {
                    detail.PsiProps.CalcWithFemCalculation = false;
                    detail.ExternCalc(iv, isBHKW);
                }
                else
                {
                    // When ag is 3, psiValue is written into the stored properties, so the forced
                    // type stays after this call.
                    if (PsiTherm.ag == 3)
                        detail.PsiProps.CalcType = ePsiThermTypeOfCalculation.psiValue;

                    detail.PsiProps.CalcWithFemCalculation = true;

                    switch (detail.PsiProps.CalcType)
                    {
                        case ePsiThermTypeOfCalculation.psiValue:

                            // The multi-temperature dialog needs ag to be 5 or 0; any other value
                            // shows the not-available notice and ends the case without
                            // calculating.
                            if (!detail.PsiProps.CalcWithMultiTemp)
                            {
                                detail.ExternCalc(iv, isBHKW);
                            }
                            else
                            {
                                if (PsiTherm.ag != 5 && PsiTherm.ag != 0)
                                {
                                    Document.ShowFunctionNotAvailable();
                                    break;
                                }
                                FormModL2L dlg = new FormModL2L(detail, iv);

                                // Both dialog outcomes end the case, and the child-element checks
                                // below run either way.
                                if (dlg.ShowDialog() != DialogResult.OK)
                                    break;
                            }
                            break;
                        case ePsiThermTypeOfCalculation.psiValueWallSole:

                            // Wall/sole calculation is offered only when ag is 5.
                            if (PsiTherm.ag != 5)
                            {
                                Document.ShowFunctionNotAvailable();
                                break;
                            }

                            ObjectsProperties.PsiThermDialog soleCtrl = new ObjectsProperties.PsiThermDialog(detail, iv);

                            if (soleCtrl.ShowDialog() != DialogResult.OK) {}
                            break;
                        case ePsiThermTypeOfCalculation.fValue:
                            detail.ExternCalc(iv, isBHKW);
                            break;

                        default:
                            break;
                    }
                }

                BaseObjectCollList prt, psrt, dhtr, dhts;
                // Each of the six blocks below repeats one pattern: look for direct children of
                // one display type; if none exist, take default properties from
                // Application.BaseProps or build new ones, insert the element, and attach it to
                // the detail. Repeated runs therefore add nothing once each type exists. The
                // blocks also run after a not-available notice or a cancelled dialog.
                BaseObjectCollList arral = detail.FindChildren(typeof(PsiColorElement), false);

                prt = detail.FindChildren(typeof(PsiIsoElement), false);
                psrt = detail.FindChildren(typeof(PsiNetElement), false);

                if (arral.Count < 1)
                {
                    PsiColorProperties  lpsi = (PsiColorProperties)Application.BaseProps.FindBaseProperties(typeof(PsiColorElement), 0, typeof(PsiColorProperties));

                    if (lpsi == null)
                        lpsi = new PsiColorProperties(typeof(PsiColorElement), 0);

                    PsiColorElement lpsie = new PsiColorElement(detail.Document, lpsi);
                    detail.Document.InsertExclusively(lpsie, iv.ViewMap, Document.UndoMode.Off);
                    int lpart = detail.AddChildElement(lpsie, false);
                }

                if (prt.Count < 1)
                {
                    PsiIsoProperties ap = (PsiIsoProperties)Application.BaseProps.FindBaseProperties(typeof(PsiIsoElement), 0, typeof(PsiIsoProperties));

                    if (ap == null)
                        ap = new PsiIsoProperties(typeof(PsiIsoElement), 0);

                    PsiIsoElement axc = new PsiIsoElement(detail.Document, ap);
                    detail.Document.InsertExclusively(axc, iv.ViewMap, Document.UndoMode.Off);
                    int aline = detail.AddChildElement(axc, false);
                }

                if (psrt.Count < 1)
                {
                    PsiNetProperties cp = (PsiNetProperties)Application.BaseProps.FindBaseProperties(typeof(PsiNetElement), 0, typeof(PsiNetProperties));

                    if (cp == null)
                        cp = new PsiNetProperties(typeof(PsiNetElement), 0);

                    PsiNetElement vb = new PsiNetElement(detail.Document, cp);
                    detail.Document.InsertExclusively(vb, iv.ViewMap, Document.UndoMode.Off);
                    int ix = detail.AddChildElement(vb, false);
                }

                BaseObjectCollList lhtrt = detail.FindChildren(typeof(HeatFlowColorElement), false);

                dhtr = detail.FindChildren(typeof(HeatFlowIsoElement), false);
                dhts = detail.FindChildren(typeof(HeatFlowArrowElement), false);

                if (lhtrt.Count < 1)
                {
                    HeatFlowColorProperties vv = (HeatFlowColorProperties)Application.BaseProps.FindBaseProperties(typeof(HeatFlowColorElement), 0, typeof(HeatFlowColorProperties));

                    if (vv == null)
                        vv = new HeatFlowColorProperties(typeof(HeatFlowColorElement), 0);

                    HeatFlowColorElement r = new HeatFlowColorElement(detail.Document, vv);
                    detail.Document.InsertExclusively(r, iv.ViewMap, Document.UndoMode.Off);
                    int n = detail.AddChildElement(r, false);
                }

                if (dhtr.Count < 1)
                {
                    HeatFlowIsoProperties ap = (HeatFlowIsoProperties)Application.BaseProps.FindBaseProperties(typeof(HeatFlowIsoElement), 0, typeof(HeatFlowIsoProperties));

                    if (ap == null)
                        ap = new HeatFlowIsoProperties(typeof(HeatFlowIsoElement), 0);

                    HeatFlowIsoElement eV = new HeatFlowIsoElement(detail.Document, ap);
                    detail.Document.InsertExclusively(eV, iv.ViewMap, Document.UndoMode.Off);
                    int jx = detail.AddChildElement(eV, false);
                }

                if (dhts.Count < 1)
                {
                    HeatFlowArrowProperties xsa = (HeatFlowArrowProperties)Application.BaseProps.FindBaseProperties(typeof(HeatFlowArrowElement), 0, typeof(HeatFlowArrowProperties));

                    if (xsa == null)
                        xsa = new HeatFlowArrowProperties(typeof(HeatFlowArrowElement), 0);

                    HeatFlowArrowElement af = new HeatFlowArrowElement(detail.Document, xsa);
                    detail.Document.InsertExclusively(af, iv.ViewMap, Document.UndoMode.Off);
                    detail.AddChildElement(af, false);
                }
                #region Temp-Label
                // Temperature labels are refreshed only after the display children exist.
                TemperatureLabel.OwnTextLabelValues(detail.Document, detail.Foil.BaseObjectList);
                #endregion // Temp-Label

                // The redraw targets Application.ActiveView, which need not be the view passed in
                // as iv.
                if (!isGenerator)
                    PsiDetailElement.UpdateDrawing(Application.ActiveView, detail.PsiProps);
                else
                {
                    // Before redrawing, the generator path switches the display to the FEM mesh
                    // and turns off the boundary and U-value section drawing.
                    detail.PsiProps.SetDrawingElementsModus((int)ePsiThermDrawElementModus.FEM_Mesh);
                    detail.PsiProps.DrawFEMElements = true;
                    detail.PsiProps.DrawBoundary = false;
                    detail.PsiProps.DrawUValueSectionElements = false;

                    PsiDetailElement.UpdateDrawing(Application.ActiveView, detail.PsiProps);
                }

                // Psi results take priority over f-value results. A psi result counts only if
                // GetUlist is non-empty; for example, a total of 0.0005 returns false even with a
                // non-empty list.
                if (detail.ResultsPsiCalc != null)
                    return (detail.GetUlist().Count > 0) ? (detail.ResultsPsiCalc.TotalHeatFlowBase > .001): (false);
                else if (detail.ResultsFValCalc != null)
                    return (detail.ResultsFValCalc.TotalHeatFlowBase > .001);
                return false;
                }
            catch (Exception exc)
            {
                // The user sees no message here; the failure appears only in the debug log and as
                // a false return.
                Logging.Log(null, RID.Fehler_bei_der_Detailberechnung, exc, LoggingType.Debug);
                return false;
            }
        }

		/// <summary>
		/// Acts only on eClicked events whose data is a main control with both a view and detail
		/// properties; it redraws using those properties and changes no results.
		/// </summary>
		internal static void OnClicked(PsiEventArgs eArgs)
		{
			#region Clicked
			// Clicked
			try
			{
				if (eArgs.description == ePsiEventArgsDescription.eClicked)
				{
					PsiThermMainCrtl ptmc = eArgs.data as PsiThermMainCrtl;
					if (ptmc != null)
					{
						if (ptmc.TheViewRef != null)
						{
							if (ptmc.PsiDetailProps != null)
							{
								// PsiDetail
								PsiDetailElement.UpdateDrawing(ptmc.TheViewRef, ptmc.PsiDetailProps);
							}
						}
					}
				}
			}
			catch (Exception exc)
			{
				Logging.Log(null, RID.Fehler_bei_der_Detailberechnung, exc, LoggingType.Debug);
			}
			#endregion // Clicked
		}

		/// <summary>
		/// Each description is tested in a separate if block; since an event carries one
		/// description, at most one block does work per call.
		/// </summary>
		internal static void OnCommand(PsiEventArgs eArgs)
		{
			#region ClickedCreMesh
			// Clicked
			try
			{
				if (eArgs.description == ePsiEventArgsDescription.eClickedAndClearMesh)
				{
					PsiThermMainCrtl ptmc = eArgs.data as PsiThermMainCrtl;
					if (ptmc != null)
					{
						if (ptmc.TheViewRef != null)
						{
							if (ptmc.PsiDetailProps != null)
							{
								// PsiDetail
								IView pive = ptmc.TheViewRef;
								PsiDetailProperties pdp = ptmc.PsiDetailProps;
								// The result is not null-checked; if the foil holds no detail, the
								// next call throws and the outer handler logs the error.
								PsiDetailElement pde = PsiDetailElement.Find(pive.ViewMap.ViewFoil.BaseObjectList);

								// ViewName
								pdp.SetViewName(pive);

								// Results are erased before the new mesh is built and drawn, so
								// the redraw shows no values from the previous calculation.
								pde.EraseCalculationResults();

                                pde.PrepareMesh(pive);

								// Darstellung neu
								PsiDetailElement.UpdateDrawing(pive, pdp);
							}
						}
					}
				}
				#endregion // ClickedCreMesh
				#region ClickedCreMeshFile
				// Create Mesh-File
				if (eArgs.description == ePsiEventArgsDescription.eCleckedCreateFEMFile)
				{
					PsiThermMainCrtl ptmc = eArgs.data as PsiThermMainCrtl;
					if (ptmc != null)
					{
						if (ptmc.TheViewRef != null)
						{
							if (ptmc.PsiDetailProps != null)
							{
								// If Mesh is an A.ConductionTask, the FVM object is written with
								// the U filter; otherwise the FEM conduction object is written
								// with the P filter. Either object is created on demand when the
								// detail does not hold one yet.
								PsiDetailElement detail = PsiDetailElement.Find(ptmc.TheViewRef.ViewMap.ViewFoil.BaseObjectList);

								// UV-Wert
								if (detail.Mesh is A.ConductionTask)
								{
									IFvmHeat2D cond = detail.FvmHeat2D;
									if (cond == null)
										cond = detail.CreateFvmHeat2D();

									if (cond != null)
									{
										SaveFileDialog saveDlg = new SaveFileDialog();
										saveDlg.Filter = RID.SaveFEM_U_Filter;
										DialogResult dr = saveDlg.ShowDialog();
										// The file is written only when the save dialog returns
										// OK; cancelling leaves everything unchanged.
										if (DialogResult.OK == dr)
										{
											// SaveTo
											bool isRes = cond.WriteToFile(saveDlg.FileName);
										}
									}
									else
									{
										// This message is the same one shown in the Psi branch
										// when no conduction object can be created.
										DialogResult dr = MessageBox.Show(ResourceHelper.GetString(RID.No_g0_to_calculate_an_U_value));
									}
								}
								else 
								{
									// Psi
									HeatConduction2D cond = detail.FemHeat2D;
									if (cond == null)
										cond = detail.CreateHeatConduction2D();

									if (cond != null)
									{
										SaveFileDialog saveDlg = new SaveFileDialog();
										saveDlg.Filter = RID.SaveFEM_P_Filter;
										DialogResult dr = saveDlg.ShowDialog();

										if (DialogResult.OK == dr)
										{
											// SaveTo
											bool isRes = cond.WriteToFile(saveDlg.FileName);
										}
									}
									else
									{
										MessageBox.Show(ResourceHelper.GetString(RID.No_g0_to_calculate_an_U_value));
									}
								}
							}
						}
					}
				}
				#endregion // ClickedCreMeshFile
				#region PrintOut
				if (eArgs.description == ePsiEventArgsDescription.eClickedPrintOut)
				{
					// For this event the control comes from sender, while data carries the pressed
					// button's string.
					PsiThermMainCrtl ptmc = eArgs.sender as PsiThermMainCrtl;
					string btn = eArgs.data as string;

					if (btn != null && ptmc != null && ptmc.PsiDetailProps != null)
					{
						// PDF export runs template selection first, and ShowOutput still follows
						// with the same button string.
						if (btn == RID.PdfExport)
						{
							// Export
							PsiExportController.ChooseTemplates(ptmc.PsiDetailProps); // FE-Export
						}
					}

					// ..Ausgabe
					PsiTherm.ShowOutput(ptmc, btn);
				}
				#endregion // PrintOut
				#region ChangeIso
				if (eArgs.description == ePsiEventArgsDescription.eClickedChangeIsoThermDistance)
				{
					PsiThermMainCrtl pmc = eArgs.data as PsiThermMainCrtl;

                    if (pmc != null)
                    {
                        if (pmc.TheViewRef != null)
                        {
                            if (pmc.PsiDetailProps != null)
                            {
                                // The redraw below uses the detail's own properties, not the
                                // control's PsiDetailProps.
                                PsiDetailElement detail = PsiDetailElement.Find(pmc.TheViewRef.ViewMap.ViewFoil.BaseObjectList);
                                if (detail != null)
                                {
                                    // Isotherms are recalculated from existing results; no new
                                    // calculation is run.
                                    detail.CalcIsotherms();

                                    // Darstellung neu
                                    PsiDetailElement.UpdateDrawing(pmc.TheViewRef, detail.PsiProps);
                                }
                            }
                        }
                    }
				}
				#endregion // ChangeIso
				#region HeatArrows
				if (eArgs.description == ePsiEventArgsDescription.eClickedChangeHeatFlowArrows)
				{
					PsiThermMainCrtl pmc = eArgs.data as PsiThermMainCrtl;
					if (pmc != null)
					{
						if (pmc.TheViewRef != null)
						{
							if (pmc.PsiDetailProps != null)
							{
                                PsiDetailElement detail = PsiDetailElement.Find(pmc.TheViewRef.ViewMap.ViewFoil.BaseObjectList);

								if (detail != null)
								{
									// Heat-flow vectors are rebuilt the same way, then redrawn
									// using the detail's properties.
									detail.CalcHeatFlowVectors();
                                    PsiDetailElement.UpdateDrawing(pmc.TheViewRef, detail.PsiProps);
								}
							}
						}
					}
				}
				#endregion // HeatArrows
			}
			catch (Exception exc)
			{
				Logging.Log(null, RID.Fehler_bei_der_Detailberechnung, exc, LoggingType.Debug);
			}
		}
		/// <summary>
		/// Does nothing unless the button, control, view and detail properties are all present;
		/// then it needs a calculated detail before any export.
		/// </summary>
		private static void ShowOutput(PsiThermMainCrtl mainCtrl, string button)
		{
			if (button != null)
			{
				if (mainCtrl != null)
				{
					if (mainCtrl.TheViewRef != null)
					{
						if (mainCtrl.PsiDetailProps != null)
						{
							// Ausgabe
							ProjectPlannerAdressData theAdressData = null;

							// Actual detail
							PsiDetailElement deta = PsiDetailElement.Find(mainCtrl.TheViewRef.ViewMap.ViewFoil.BaseObjectList);

							if (deta == null || !deta.IsCalculated())
							{
								MessageBox.Show(ResourceHelper.GetString(RID.Es_lagen_keine_Werte_zur_Ausgabe_vor));
								return;
							}

							// deta cannot be null here, since the check above has already
							// returned.
							if (deta != null)
								theAdressData = deta.Document.DataObjects.GetTypedObject(typeof(ProjectPlannerAdressData)) as ProjectPlannerAdressData;

							if (theAdressData != null)
							{
								// The address dialog opens only when OfficeLine is empty. The
								// edits are made on a clone and copied back only on OK, so
								// cancelling leaves the stored address data as it was.
								if (theAdressData.OfficeLine.Length < 1)
								{
									// Dialog to get input data
									ProjectPlannerAdressData cloned = theAdressData.Clone() as ProjectPlannerAdressData;
									if (cloned.ShowDialog() == DialogResult.OK)
									{
										theAdressData.CopyValuesFrom(cloned);
									}
								}
							}

							// The controller is constructed for every button; a string matching
							// none of the four branches below creates it and then does nothing.
							Brivelin.PlugIns.PsiTherm.Forms.FuExport.PsiExportController te = new Brivelin.PlugIns.PsiTherm.Forms.FuExport.PsiExportController(mainCtrl);

							if (button == RID.PdfView) te.PrintWithOptions();
							else if (button == RID.Print) te.P();
							else if (button == RID.ExcelView) te.DesignTemplate();
							else if (button == RID.XLSX_View) te.T();
						}
					}
				}
			}
		}
	}
}
