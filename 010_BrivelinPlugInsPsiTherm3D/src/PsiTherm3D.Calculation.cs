/*
 * Handles the plugin's tool events and runs its thermal calculations on a 3D detail. Most tool
 * handlers build an interactive tool and push it onto the active document's tool stack, or start a
 * calculation step, and they log any exception's stack trace instead of letting it escape. The
 * calculations work on the PsiDetail3DElement returned by GetActivePsiDetail3DElement.
 * GenerateFemNet builds the macro mesh and heat flow; CalculateHeatFlow checks materials and
 * writes the mesh and input files before solving; CalculateChiValue runs heat flow when needed,
 * then stores the dialog's U and psi rows. Static members share mainControl, which
 * CreatePsiTherm3DCtrlForm creates and UpdatePsiTherm3DCtrlForm rebinds.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using A;

using Brivelin.CyCore;
using Brivelin.CyCore.Licensing;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Settings;
using Brivelin.DalraVel;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Tools;
using Brivelin.AECPlus;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.ColorBar;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.MaterialLegend;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.BoundaryLegend;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;

using Brivelin.PlugIns.PsiTherm3D.Forms;
using Brivelin.PlugIns.PsiTherm3D.ChiValue;
using Brivelin.PlugIns.PsiTherm3D.Views;

using Brivelin.PrilaZo.Win32;
using Application = Brivelin.CyCore.Application;
using DortaRo.Elements.MoveAndCopy;
using DortaRo.Common.Tools;


namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Plugin-Class
    /// </summary>
    public partial class PsiTherm3D : IPlugIn, ILicenseComponent, ILicenseComponentDialog
    {         
        #region Event Handling
       
        /// <summary>
        /// Runs the chi calculation with onlyNet false; an exception is logged with the plugin as
        /// source and only its stack trace as text.
        /// </summary>
        private void CallChiTool_OnToolClicked(IView activeView, Guid toolID)
        {

            try
            {
                CalculateChiValue(activeView, false);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Starts mesh generation for the active view; failures are logged, not rethrown.
        /// </summary>
        private void GenerateFemNet_OnToolClicked(IView activeView , Guid toolID)
        {
            try
            {
                GenerateFemNet(activeView);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        
        /// <summary>
        /// Pushes a temperature label tool on the active foil, but only for a graphic view that has
        /// a document; any other view is ignored. It is static, so it logs with a null source.
        /// </summary>
        private static void Plot2DTemperatureLabelTool_OnToolClicked(IView activeView, Guid toolID)
        {
            try
            {
                if (activeView != null) 
                {
                    if (activeView.IsGraphicView && activeView.Document != null)
                    {
                        ToolTemperatureLabel cpsiTool = 
                            new ToolTemperatureLabel(activeView.Document, activeView.ActiveFoil,ResourceHelper.GetString("t_writeTemperature"));
                        activeView.Document.ToolStack.Push(cpsiTool, true);
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Pushes a rectangle print box tool of trim type on the active foil of a graphic view with
        /// a document; other views are ignored.
        /// </summary>
        private static void PrintBoxTool_OnToolClicked(IView activeView, Guid toolID)
        {
           
            try
            {
                if (activeView != null && activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        Tool cpPrintBoxTool =
                            new ToolPrintBox(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("t_printBox"), 2, ToolRectangle.RectType.Trim);
                        activeView.Document.ToolStack.Push(cpPrintBoxTool, true);
                    }
                }
               
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }
        
        /// <summary>
        /// The colour bar takes its plot data from the foil in mainControl's view map, not from
        /// activeView's foil, so it needs mainControl and its TheViewRef to be set. A missing
        /// reference or a foil that is not a BFoil throws, and that exception is only logged.
        /// </summary>
        private static void Plot2DFactorUTool_OnToolClicked(IView activeView, Guid toolID)
        {
            
            try
            {
                if (activeView != null)
                {
                    if (activeView.IsGraphicView)
                    {
                        if (activeView.Document != null)
                        {
                            Tool cpFactorUTool =
                                new ToolColorBar(
                                    Plot2DElement.GetPlotData2DFromFoil((BFoil)mainControl.TheViewRef.ViewMap.ViewFoil),
                                    activeView, ResourceHelper.GetString("t_facorU"),
                                    Tool.ExclusiveMode.StayOn);
                            activeView.Document.ToolStack.Push(cpFactorUTool, true);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Pushes a material legend tool that stays on. Like the factor U tool, its foil comes from
        /// mainControl's view map.
        /// </summary>
        private static void Plot2DHeatFlowTool_OnToolClicked(IView activeView, Guid toolID)
        {
            
            try
            {
                if (activeView != null)
                {
                    if (activeView.IsGraphicView)
                    {
                        if (activeView.Document != null)
                        {
                            Tool cpHeatTool =
                                new ToolMaterialLegend(
                                    mainControl.TheViewRef.ViewMap.ViewFoil,
                                    activeView, ResourceHelper.GetString("t_heatFlow"),
                                    Tool.ExclusiveMode.StayOn);  
                            activeView.Document.ToolStack.Push(cpHeatTool, true);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Pushes a boundary legend tool that stays on, built on the foil from mainControl's view
        /// map.
        /// </summary>
        private static void Plot2DTemperatureTool_OnToolClicked(IView activeView, Guid toolID)
        {
            try
            {
                if (activeView != null)
                {
                    if (activeView.IsGraphicView )
                    {
                        if (activeView.Document != null)
                        {
                            Tool cpBoundaryTool =
                                new ToolBoundaryLegend(
                                    mainControl.TheViewRef.ViewMap.ViewFoil,
                                    activeView, ResourceHelper.GetString("t_temperature"),
                                    Tool.ExclusiveMode.StayOn);
                            activeView.Document.ToolStack.Push(cpBoundaryTool, true);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }
       
        /// <summary>
        /// Opens the section view dialog for the view, unless L(true) is false.
        /// </summary>
        private void CallSectionViewTool_OnToolClicked(IView activeView, Guid toolID)
        {
            try
            {
                if (!L(true))
                {
                    return;
                }
                SectionViewDialog.ShowForView(activeView);
            } 
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Starts an open polygon section tool that stays on, unless L(true) is false.
        /// </summary>
        private void CallSectionHidrophDiffusionTool_OnToolClicked(IView activeView, Guid toolID)
        {
            try
            {
                if (!L(true))
                {
                    return;
                }
                SectionViewTool3D studentViewTool = new SectionViewTool3D(
                    activeView.Document, activeView.ActiveFoil,
                    ResourceHelper.GetString("t_sectionBoardDiag"), null,
                    Tool.ExclusiveMode.StayOn, ToolPolygon.PolyType.PolygonOpen);
                   // When the tool raises OnAddGuides, AfterCloneHydrophTool fills the new section
                   // foil it is given with a detail element and a collision element.
                   studentViewTool.OnAddGuides += new CadTool3dUniversal.OnAddGuidesEventHandler(AfterCloneHydrophTool);
                   activeView.Document.ToolStack.Push(studentViewTool, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        private void FechUIdlg_It_onComplete(object sender, CompleteContextMenuEventArgs e)
        {
            int i = bx.Count;
        }
        
        /// <summary>
        /// Answers a transform request. Only a Move request pushes a Tool3DMoveXYZ on the active
        /// document and returns true; every other type returns false.
        /// </summary>
        private bool TransformElements(object sender, TransformEventArgs e)
        {
            ViewMap3D vmap3d;
            try
            {
                vmap3d = e.ActiveView.ViewMap as ViewMap3D;
                // Without a reference point the view must have a 3D view map. With a reference
                // point the request goes on even when the cast gave null.
                if ( !e.WithReferencePoint &&  vmap3d == null)
                {
                    return false;
                }
                
                bool cloneTool = false;
                switch (e.Type)
                {
                    case (TransformEventArgs.eTransformtype.Move):
                        Tool3DMoveXYZ tl3DMoveXYZ = new Tool3DMoveXYZ(2, e.Objects, Brivelin.CyCore.Application.ActiveDocument,
                                            Brivelin.CyCore.Application.ActiveFoil, CLL.L(12787), null, Tool.ExclusiveMode.StayOn);
                        // The move tool gets the same OnAddGuides hook as the section tool, so its
                        // new section foil is filled the same way.
                        tl3DMoveXYZ.OnAddGuides += new DortaRo.Common.Tools.CadTool3dUniversal.OnAddGuidesEventHandler(AfterCloneHydrophTool);
                        Brivelin.CyCore.Application.ActiveDocument.ToolStack.Push(tl3DMoveXYZ, true);
                        cloneTool = true;
                        break;
                    default:
                        break;
                }
                return cloneTool;

            }

            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return true;
            }
        }
        #endregion
 
        #region CyCore licensing
        /// <summary>
        /// Sets up license state from the plugin data string. It returns at once while cc is set,
        /// and cc is set only when that string contains the match string built below. On a match it
        /// marks demo or student keys, starts the lock with a built init string, and updates the
        /// version flags and trial days.
        /// </summary>
        private void LicensingCheck() 
        {
            if (cc)
                return;
            string hash = "";
            hash += CLL.L(12812);
            hash += CLL.L(12815);
            hash += CLL.L(12818);
            hash += CLL.L(12818);
            // The plugin data string is kept in v; the search below needs it non-null.
            v = Application.PlugInHost.GetPluginDataString(this);
            if (v != null && v.IndexOf(hash) >= 0)
            {
                cc = true;
                string keyType = SevLockHelper.StrHot;
                string keyStudent = SevLockHelper.KeyStudent;
                string keyDemo = SevLockHelper.KeyDemo;
                w = hash;
                // Only the license text is uppercased, so the demo and student markers are found
                // in any case only if SevLockHelper's key strings are themselves uppercase.
                string upperLicense = v.ToUpper();
                bool keyIsDemo = upperLicense.IndexOf(keyDemo) >= 0;
                bool keyIsStudent = upperLicense.IndexOf(keyStudent) >= 0;
                int expires = 248;
                // Builds key/value pairs: the app id, then segments joined by CLL.L(1), each a
                // key, the CLL.L(12844) separator and a value. The student and demo values come
                // from bool.ToString, so they read "True" or "False".
                string initString = SevLockHelper.KeyAppID + CLL.L(12821) +
                    CLL.L(1) + keyType + CLL.L(12844) + expires.ToString() +
                    CLL.L(1) + keyStudent + CLL.L(12844) + keyIsStudent.ToString() +
                    CLL.L(1) + keyDemo + CLL.L(12844) + keyIsDemo.ToString() +
                    CLL.L(1) + SevLockHelper.KeyVersion + CLL.L(12844) + System.Windows.Forms.Application.ProductVersion;

                // Demo is reset first, so only the two branches below can turn it on again.
                Application.Version.Demo = false;

                // Demo and student flags and the trial days are applied only when InitSevlock
                // returns 1.
                if ((SevLockHelper.InitSevlock(initString) == 1))
                {
                    if (keyIsDemo) { Application.Version.Demo = true; }
                    if (keyIsStudent) { Application.Version.Student = true; }

                    Application.Version.TrialDaysLeft = SevLockHelper.TrialDaysLeft((CLL.L(662)));
                }
                // This runs whatever InitSevlock returned, so an unlicensed result forces Demo on
                // even after a successful init.
                if(!SevLockHelper.IsLicensed(CLL.L(662), 14, ""))
                {
                    Application.Version.Demo = true;
                }
            }
        }
        
        /// <summary>
        /// For render-object events from super bar or super slab elements, replies with a new
        /// default LineProperties in e.returnedData. Other senders and other descriptions are left
        /// unanswered.
        /// </summary>
        private void LimitedQuantity_RenderingObject(object sender, AECEventArgs e)
        {
            if ((sender is SuperBarElement || sender is SuperSlabElement) 
                    && e.description == eAECEventArgsDescription.RenderObject)
            {
                LineProperties prop = new LineProperties();
                e.returnedData = prop;
            }
        }
        #endregion
        private void Document_New(DocumentEventArgs e)
        {
         
        }
        #region Two Dim Drawings
       
        /// <summary>
        /// Fills a new section foil. The detail element is built from stored base properties, or
        /// new defaults when none are stored, and switched to HYDROPH mode. Its solid geometry is
        /// built before insertion. A collision element is then linked as the detail's child and
        /// inserted into the same foil.
        /// </summary>
        private static void AfterCloneHydrophTool(string properties, IView activeView, ViewMap3D oldViewMap, BFoil newSectionViewFoil)
        {
            //Create InternalFoil and let it construct Geometry
            PsiDetail3DProperties props = (PsiDetail3DProperties)Application.BaseProps.FindBaseProperties(typeof(
                PsiDetail3DElement), 0, typeof(PsiDetail3DProperties));
            if(props == null)
            {
                props = new PsiDetail3DProperties();
            }
            props.SetDrawingElementsModus(PsiDetail3DElement3DModus.HYDROPH);
            PsiDetail3DElement genInternalFoilElement = new PsiDetail3DElement(activeView.Document, props);
            genInternalFoilElement.ConstructSolidGeometry();
            //insert elements
            activeView.Document.Insert(genInternalFoilElement, newSectionViewFoil);

            //create and instert the mesh
            PsiCollisionProperties prc = (PsiCollisionProperties)Application.BaseProps.FindBaseProperties(typeof(
                PsiCollisionElement), 0, typeof(PsiCollisionProperties));
            // As with the detail properties, stored collision properties win; defaults are created
            // only when none are found.
            if (prc == null)
            {
                prc = new PsiCollisionProperties(typeof(
                PsiCollisionElement), 0);
            }
            PsiCollisionElement macroMesh = new PsiCollisionElement(activeView.Document, prc);
            // The child link is made before insertion, so the mesh enters the foil already
            // attached to its detail.
            genInternalFoilElement.AddChildElement(macroMesh, false);
            activeView.Document.Insert(macroMesh, newSectionViewFoil);
        }
        /// <summary>
        /// Hides the standard-bar, window-bar and modification-bar items and report lists the
        /// plugin does not use, and keeps the modification settings button visible. A failure is
        /// logged and leaves earlier assignments in place.
        /// </summary>
        private void SetToolBarSettings()
        {
            try
            {
                ToolBarSettings.StandardBar.showRoofDetails = eToolBarSetting.Hidden;
                ToolBarSettings.StandardBar.grid = eToolBarSetting.Hidden;
                ToolBarSettings.StandardBar.snap = eToolBarSetting.Hidden;
                ToolBarSettings.StandardBar.showLineWidth = eToolBarSetting.Hidden;
                ToolBarSettings.StandardBar.showGuides = eToolBarSetting.Hidden;
                ToolBarSettings.WindowsBar.tabbedMDI = eToolBarSetting.Hidden;
                ToolBarSettings.WindowsBar.mdiLayoutCascade = eToolBarSetting.Hidden;
                ToolBarSettings.WindowsBar.mdiLayoutHorizontalTile = eToolBarSetting.Hidden;
                ToolBarSettings.WindowsBar.mdiLayoutVerticalTile = eToolBarSetting.Hidden;
                ToolBarSettings.ModificationBar.deleteWizard = eToolBarSetting.Hidden;
                ToolBarSettings.ModificationBar.selectWizard = eToolBarSetting.Hidden;
                ToolBarSettings.ModificationBar.setting = eToolBarSetting.Visible;
                ToolBarSettings.MainMenu.OutputMenu.ReportsMenu.lists = eToolBarSetting.Hidden;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Runs the heat flow solution for the active detail in a fixed order: material check,
        /// macro mesh, mesh file, input file, model calculation, heat flow. A failed step shows a
        /// message or simply returns, so later steps never run on incomplete input.
        /// </summary>
        public static void CalculateHeatFlow(IView activeView, bool onlyNet)
        {
            if (activeView == null || activeView.Document == null)
            {
                return;
            }

            if (!L(true))
            {
                return;
            }
            try
            {
                PsiDetail3DElement psiDet = GetActivePsiDetail3DElement();
                if (psiDet == null)
                {
                    DialogResult dr = MessageBox.Show(ResourceHelper.GetString("t_FEM_NET_executed_first"));
                    return;
                }
                List<ISuperElement3D> superElems = psiDet.GetSuperElems();
                List<ISuperElement3D> superNotLambdaElems = new List<ISuperElement3D>();
                foreach (ISuperElement3D superElem in superElems)
                {
                    // A conductivity below 0.0001 counts as missing. For example 0.00005 is
                    // rejected and 0.035 is accepted.
                    if (superElem.SuperProps.LambdaMaterial < 0.0001)
                    {
                        superNotLambdaElems.Add(superElem);
                    }
                }
                // The message gives the reason, then one material name per line, each followed by
                // the CLL.L(12989) separator. The calculation stops until every material has a
                // value.
                if (superNotLambdaElems.Count > 0)
                {
                    string msg = ResourceHelper.GetString("t_MaterialMustGetLambda");
                    msg += CLL.L(12989);
                    msg += ResourceHelper.GetString("t_because");
                    msg += CLL.L(12989);
                    foreach (ISuperElement3D superElem in superNotLambdaElems)
                    {
                        msg += superElem.SuperProps.Material.Name;
                        msg += CLL.L(12989);
                    }
                    DialogResult dr1 = MessageBox.Show(msg, ResourceHelper.GetString("t_FEM_NET"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }                

                // A mesh is generated only when none exists or it has no coordinates. If
                // generation still leaves no coordinates, the method returns without a message.
                if (psiDet.DataMacroMesh == null || psiDet.DataMacroMesh.coords.Count < 1)
                {
                    bool ret1 = psiDet.GenerateMacroMesh();
                    if (psiDet.DataMacroMesh.coords.Count < 1)
                    {
                        return;
                    }
                }
                // The mesh file is written before the input file, and a failure in either shows
                // the same message and stops before any solving.
                if (!psiDet.MashFileOut(true))
                {
                    DialogResult dr = MessageBox.Show(ResourceHelper.GetString("t_femNetNotExecuted"));
                    return;
                }
                if (!psiDet.FileOut(true))
                {
                    DialogResult dr = MessageBox.Show(ResourceHelper.GetString("t_femNetNotExecuted"));
                    return;
                }

                // The model calculation's result is not checked; heat flow runs after it in any
                // case.
                bool ret = psiDet.CalculateKbKepsModell();
                psiDet.CalculateHeatFlow(true);
                
            }
            catch (Exception ex)
            {
                Logging.Log(null, CLL.L(8895), ex, LoggingType.Error);
            }
        }
        /// <summary>
        /// Computes chi-based psi values. It needs a detail set to the psiValue calculation type.
        /// If the detail is not yet calculated it offers to run heat flow first. It then stores the
        /// dialog's rows and recalculates.
        /// </summary>
        public static void CalculateChiValue(IView activeView, bool onlyNet)
        {
            try
            {
                PsiDetail3DElement psiDet = GetActivePsiDetail3DElement();
                if (psiDet== null)
                {
                    DialogResult dr = MessageBox.Show(ResourceHelper.GetString("t_FEM_NET_executed_first"));
                    return;
                }
                if (activeView == null || activeView.Document == null)
                {
                    return;
                }
                if (!L(true))
                {
                    return;
                }
                // Other calculation types are refused with an information box instead of being
                // run.
                if (psiDet.DetailProps.CalcType != ePsiTherm3DTypeOfCalculation.psiValue)
                {
                    DialogResult dr1 = MessageBox.Show(ResourceHelper.GetString("t_HeatFactorNotExecuted"),
                        ResourceHelper.GetString("t_PsiThermal"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                // The user must answer Yes to run heat flow. Afterwards the state is checked
                // again, because CalculateHeatFlow returns nothing and can stop at any of its
                // checks.
                if (!psiDet.IsCalculated())
                {
                    if (MessageBox.Show(ResourceHelper.GetString("t_CalculateOnlyHeat"),
                        ResourceHelper.GetString("t_PsiThermal"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) != DialogResult.Yes)
                    {
                        return;
                    }
                    try { CalculateHeatFlow(activeView, onlyNet); }
                    catch
                    {
                        // An exception from the heat flow run marks the detail as not calculated
                        // before leaving.
                        psiDet.NotCalculated();
                        return;
                    }
                    if (!psiDet.IsCalculated())
                    {
                        return;
                    }
                }
                ChiValueForm dlg = new ChiValueForm(psiDet);
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    PsiDetail3DProperties cProp = psiDet.DetailProps;
                    ChiValueData uValueList = dlg.Data;
                    if (uValueList != null)
                    {
                        // The stored U list is rebuilt from the dialog: it is cleared, then each
                        // row that is not frozen is added as a new UValueRowData made from it. For
                        // example, three rows with one frozen leave two in the list.
                        cProp.ChiUValueList.Clear();
                        foreach(UValueRowData row in uValueList.UValues)
                        {
                            if (!row.IsFrozen)
                            {
                                UValueRowData uVR = new UValueRowData(row);
                                cProp.ChiUValueList.Add(uVR);
                            }
                        }
                        // The psi list takes the wizard's psi rows.
                        cProp.ChiPsiValueList.CopyValuesFrom(uValueList.PsiValues);
                        // The psi value is recalculated from the new lists, and the protocol is
                        // shown even though that result is not checked.
                        bool ret = psiDet.CalculatePsiValueFromChi();
                        psiDet.ShowCalculationProtocol();
                    }
                }// end of ok
            }
            catch (Exception ex)
            {
                Logging.Log(null, CLL.L(13124), ex, LoggingType.Error);
            }
        }
        /// <summary>
        /// Builds the mesh and heat flow for the active detail with the FEM calculation switched
        /// off. That flag is set before GenerateMacroMesh so both following steps see it. Returns
        /// early without a view and document, or when L(true) is false.
        /// </summary>
        public static void GenerateFemNet(IView activeView)

        {
            
            if (activeView == null || activeView.Document == null)
            {
                return;
            }
            if (!L(true))
            {
                return;
            }
            try
            {
                PsiDetail3DElement psiDet = GetActivePsiDetail3DElement();
                if (psiDet == null)
                {
                    DialogResult dr = MessageBox.Show(ResourceHelper.GetString("t_FEM_NET_executed_first"));
                    return;
                }
                psiDet.DetailProps.CalcWithFemCalculation = false;
                bool ret = psiDet.GenerateMacroMesh();
                psiDet.CalculateHeatFlow();
            }
            catch (Exception ex)
            {
                Logging.Log(null, CLL.L(13159), ex, LoggingType.Error);
            }
        }
        #endregion
        #region GUI stuff
        /// <summary>
        /// Creates the shared mainControl, hooks its drawing and calculation property events to the
        /// static handlers, and adds it to the MDI toolbox with a label and a bitmap loaded from
        /// the assembly resource by name. mainControl must exist before any code that reads
        /// mainControl.TheViewRef runs.
        /// </summary>
        private static void CreatePsiTherm3DCtrlForm()
        {
            string message = ResourceHelper.GetString("t_HeatFlow");
           
            Bitmap bm = new Bitmap(typeof(PsiTherm3D), CLL.L(12847));
            mainControl = new PsiTherm3DMainCrtl();
            mainControl.OnChangeDrawingProperties +=
                new PsiTherm3DEvents.OnChangeDrawingPropertiesEventHandler(OnChangeDrawingProperties);
            mainControl.OnChangeCalculateProperties +=
               new PsiTherm3DEvents.OnChangeCalculatePropertiesEventHandler(OnChangeCalculateProperties);
            ToolboxItemData toolboxitemdata = new ToolboxItemData(mainControl, message, bm);
            Application.MDIParent.AddToolboxItem(toolboxitemdata);
        }
        
        /// <summary>
        /// Rebinds mainControl to the active detail's properties and its current view and brings it
        /// to the front. It returns quietly when no view is referenced or no detail exists.
        /// </summary>
        internal static void UpdatePsiTherm3DCtrlForm()
        {
            try
            {
                if (mainControl.TheViewRef == null)
                {
                    return;
                }
                PsiDetail3DElement psiDet = GetActivePsiDetail3DElement();
                if (psiDet == null)
                {
                    return;
                }
                mainControl.SetPsiDetailPropertiesReference(psiDet.DetailProps, mainControl.TheViewRef);
                Application.MDIParent.ActivateToolboxItem(mainControl); 
            }
            catch (Exception ex)
            {
                Logging.Log(null, CLL.L(12890), ex, LoggingType.Error);
            }
        }
        #endregion

        /// <summary>
        /// Builds the 2D result elements. A Plot2DElement becomes a child of the detail, and net,
        /// colour and iso elements become children of the plot. Each properties object is taken
        /// from stored base properties or made as a default. Only when onlyNet is true are all four
        /// inserted into vmGeo, exclusively and without undo; otherwise they are only linked as
        /// children.
        /// </summary>
        internal static void CreatePlot2DElements(IView activeView, ViewMapGeo vmGeo, PsiDetail3DElement psiDet, bool onlyNet)
        {
            Plot2DProperties props = (Plot2DProperties)Application.BaseProps.FindBaseProperties(typeof(Plot2DElement), 0, typeof(Plot2DProperties));
            if (props == null)
            {
                props = new Plot2DProperties(typeof(Plot2DElement), 0);
            }
            PsiNetProperties propNet = (PsiNetProperties)Application.BaseProps.FindBaseProperties(typeof(PsiNetElement), 0, typeof(PsiNetProperties));
            if (propNet == null)
            {
                propNet = new PsiNetProperties(typeof(PsiNetElement), 0);
            }
            PsiColorProperties propColor = (PsiColorProperties)Application.BaseProps.FindBaseProperties(typeof(PsiColorElement), 0, typeof(PsiColorProperties));
            if (propColor == null) { propColor = new PsiColorProperties(typeof(PsiColorElement), 0); }
            PsiIsoProperties propIso = (PsiIsoProperties)Application.BaseProps.FindBaseProperties(typeof(PsiIsoElement), 0, typeof(PsiIsoProperties));
            if (propIso == null) { propIso = new PsiIsoProperties(typeof(PsiIsoElement), 0); }
            Plot2DElement plot2DElement = new Plot2DElement(activeView.Document, props);
            PsiNetElement netElem = new PsiNetElement(activeView.Document, propNet);
            PsiColorElement colorElem = new PsiColorElement(activeView.Document, propColor);
            PsiIsoElement isoElem = new PsiIsoElement(activeView.Document, propIso);
            int retIndex = psiDet.AddChildElement(plot2DElement, false);
            int retIndex1 = plot2DElement.AddChildElement(netElem, false);
            plot2DElement.AddChildElement(colorElem, false);
            int retIndex3 = plot2DElement.AddChildElement(isoElem, false);
            if (onlyNet)
            {
                activeView.Document.InsertExclusively(plot2DElement, vmGeo, Document.UndoMode.WithoutUndo);
                activeView.Document.InsertExclusively(netElem, vmGeo, Document.UndoMode.WithoutUndo);
                activeView.Document.InsertExclusively(colorElem, vmGeo, Document.UndoMode.WithoutUndo);
                activeView.Document.InsertExclusively(isoElem, vmGeo, Document.UndoMode.WithoutUndo);
            }
        }

        #region Document- and Viewdependend actives Tools        
        /// <summary>
        /// Enables or disables every category tool. When disabled, each tool is made visible. When
        /// enabled, visibility follows the rules below: for example, in a geo view a print tool is
        /// shown and a non-print tool outside the detail list is hidden.
        /// </summary>
        private void TuneOtherViewDependTools(bool enabled, bool geoView)
        {
            for (int i = 0; i < CategorieData.CategoryTools.Count; i++)
            {
                ToolsData td = CategorieData.CategoryTools[i];
                if (td != null)
                {
                    Application.MDIParent.CategoryEnableTool(td.ToolID, enabled);
                }
                if (!enabled)
                {
                    Application.MDIParent.CategoryVisibleTool(td.ToolID, true);
                } else
                {
                    // The detail tools are always shown while enabled. Other tools are shown for a
                    // geo view only if they are print tools, and for any other view only if they
                    // are not.
                    if (DetailToolsList.Contains(td))
                    {
                           Application.MDIParent.CategoryVisibleTool(td.ToolID, true);
                    }
                    else
                    {
                        if (geoView)
                        {
                        Application.MDIParent.CategoryVisibleTool(td.ToolID, PrintToolsList.Contains(td));
                        }else
                        {
                            Application.MDIParent.CategoryVisibleTool(td.ToolID, !PrintToolsList.Contains(td));
                        }
                    }
                }      
              
            }
        }
        #endregion 

        /// <summary>
        /// Finds the detail element in the thermal view foil of the active document; returns null
        /// when that foil or the element is missing.
        /// </summary>
        internal PsiDetail3DElement FindPsiDetail()
        {
            BFoilInternal internalFoilPsiDetail = ThermalViewFoilof(Application.ActiveDocument);
            if (internalFoilPsiDetail  != null)
            {
                    PsiDetail3DElement psiDet = PsiDetail3DElement.Find(internalFoilPsiDetail);
                    if (psiDet != null)
                    {
                        return psiDet;
                    }
            }
            return null;
        }
        /// <summary>
        /// Same lookup as above, for the given document instead of the active one.
        /// </summary>
        internal PsiDetail3DElement FindPsiDetail(Document document)
        {
            BFoilInternal internalFoilPsiDetail = ThermalViewFoilof(document);
            if (internalFoilPsiDetail != null)
            {
                PsiDetail3DElement psiDet = PsiDetail3DElement.Find(internalFoilPsiDetail);
                if (psiDet != null)
                {
                    return psiDet;
                }
            }
            return null;
        }
    }         
}
