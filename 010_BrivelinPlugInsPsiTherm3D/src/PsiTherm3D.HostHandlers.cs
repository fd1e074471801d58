/*
 * Host event handlers and plug-in interface members of the PsiTherm3D plug-in. They answer print
 * requests for 2D and 3D views, import slab elements from a chosen file into the active detail,
 * rebuild parts of each document after it loads, and write the detail's output and mesh files
 * after it is saved. Every print path meets in the static PrintReport, which runs the licence
 * check L(true), needs a calculated active detail and then prints through the shared main control
 * mainControl. L also sets the static field t, which Name reads, so the name suffix depends on
 * whichever licence check ran last. The licensing properties combine the host's demo, student and
 * edition flags with calls into the licence library, all made with the same key.
 */
namespace Brivelin.PlugIns.PsiTherm3D
{
    using Brivelin.CyAEC;
    using Brivelin.CyAEC.Elements;
    using Brivelin.CyAEC.Model;
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Licensing;
    using Brivelin.CyCore.Printing;
    using Brivelin.CyGUI.Base;
    using Brivelin.DalraVel;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.IO;
    using Brivelin.PrilaZo.Win32;
    using Brivelin.PlugIns.PsiTherm3D.Elements3D;
    using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
    using Brivelin.PlugIns.PsiTherm3D.Forms;
    using Brivelin.PlugIns.PsiTherm3D.V2D;
    using DraraLio.Fem3DHeat;
    using System;
    using System.ComponentModel;
    using System.Drawing.Printing;
    using System.IO;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using Application = Brivelin.CyCore.Application;

    public partial class PsiTherm3D : IPlugIn, ILicenseComponent, ILicenseComponentDialog
    {
        /// <summary>
        /// A 2D view asks the user for a printout type and remembers it. Choice 0 returns with
        /// returnValueAbort false, so the host goes on with its own printing. Any other confirmed
        /// choice prints the planner report. A 3D view always prints the report and swallows
        /// errors. Every other path ends with returnValueAbort true, including a cancelled dialog
        /// and any other kind of view, so the host's print is stopped there.
        /// </summary>
        private void OnBeforePrintView(PrintViewEventArgs e)
        {
            if (e.data is ViewMap2D)
            {
                // The last chosen printout type (lastPrintoutType) is offered as the preselection, and the new
                // choice is stored for the next request.
                AskPrintoutType type = new AskPrintoutType(lastPrintoutType);
                if (type.ShowDialog() == DialogResult.OK)
                {
                    lastPrintoutType = type.ChooseIndex;
                    if (type.ChooseIndex == 0)
                    {
                        e.returnValueAbort = false;
                        return;
                    }
                    this.PrintPlannerReport(e.data as IView);
                }
            }
            else if (e.data is ViewMap3D)
            {
                try
                {
                    this.PrintPlannerReport(e.data as IView);
                }
                catch
                {
                }
            }
            e.returnValueAbort = true;
        }

        private void OnBeginPrint(object sender, PrintEventArgs e)
        {
        }

        /// <summary>
        /// Prints the planner report through the static report routine, using the main control, mainControl.
        /// </summary>
        private void PrintPlannerReport(IView view)
        {
            try
            {
                // The report kind is always the key A.CLL.L(0x20d6), which is the first key that
                // PrintReport compares against.
                PsiTherm3D.PrintReport(mainControl, A.CLL.L(0x20d6));
            }
            catch (Exception exception)
            {
                // Only the stack trace is logged and the exception stops here, so
                // OnBeforePrintView still sets returnValueAbort to true afterwards.
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Lets the user pick a file and reads it with C1WBImporter. For files of version 2 or
        /// higher it builds slab elements in the plane and thickness chosen in a settings dialog,
        /// attaches them to the active detail and inserts them into the document. Nothing happens
        /// for a null view, a cancelled dialog or a file that does not exist.
        /// </summary>
        private void ImportSlabs(IView view)
        {
            if (view != null)
            {
                OpenFileDialog dialog = new OpenFileDialog {
                    Filter = A.CLL.L(0x20f5)
                };
                // The dialog starts in the last path used for component definition files, if there
                // is one; each link of the chain is checked for null first.
                IORegister register = IOManager.IORegistry[CyFileType.CyFComponentDefinition];
                if (((register != null) && (register.DefaultPaths != null)) && (register.DefaultPaths.LastUsedPath != null))
                {
                    dialog.InitialDirectory = register.DefaultPaths.LastUsedPath;
                }
                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    // A file that is missing by the time the dialog closes ends the method without
                    // a message.
                    if (!File.Exists(dialog.FileName))
                    {
                        return;
                    }
                    try
                    {
                        C1WBImporter importer = new C1WBImporter(view, dialog.FileName);
                        // Files below version 2 are not imported; the else branch shows an
                        // information message with a line break formatted into it.
                        if (importer.FoundVersion >= 2)
                        {
                            ImportC1WBSettingsDilaog dilaog = new ImportC1WBSettingsDilaog();
                            if (dilaog.ShowDialog() != DialogResult.OK)
                            {
                                return;
                            }
                            double elementThickness = dilaog.ElementThickness;
                            int insertionPlane = dilaog.InsertionPlane;
                            // The plane index and thickness from the dialog drive the creation. An
                            // empty list means nothing is attached and nothing is inserted.
                            BaseObjectCollList list = importer.CreateSuperSlabElementsFromFile(insertionPlane, elementThickness);
                            if (list.Count > 0)
                            {
                                // With no active detail element the created list is dropped: no
                                // children are added and nothing is inserted.
                                PsiDetail3DElement element = GetActivePsiDetail3DElement();
                                if (element != null)
                                {
                                    foreach (BaseObject obj2 in list)
                                    {
                                        // Only AEC elements become children of the detail, with
                                        // false as the second argument. Other objects in the list
                                        // are still inserted into the document below.
                                        if (obj2 is AECElement)
                                        {
                                            int num2 = element.AddChildElement(obj2 as AECElement, false);
                                        }
                                    }
                                    // The whole list goes into the document on the view's active
                                    // foil in a single insert call, labelled with a resource
                                    // string.
                                    view.Document.Insert(list, view.ActiveFoil, ResourceHelper.GetString(A.CLL.L(0x210c)));
                                }
                            }
                        }
                        else
                        {
                            MessageBox.Show(string.Format(ResourceHelper.GetString(A.CLL.L(0x2139)), Environment.NewLine), ResourceHelper.GetString(A.CLL.L(0x2ab)), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                    catch (C1WBImporter.WrongFileVersionException exception)
                    {
                        DialogResult result = MessageBox.Show(exception.Message, ResourceHelper.GetString(A.CLL.L(0x2ab)), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                    catch (Exception exception2)
                    {
                        Logging.Log(this, A.CLL.L(0x217c), exception2.Message, LoggingType.Error);
                    }
                }
            }
        }

        /// <summary>
        /// Runs in three steps after a document loads. First it rebuilds the 2D plot for section
        /// views whose foil holds no Plot2DElement. Then it attaches 3D super elements that have no
        /// parent detail to the active detail. Finally it refreshes that detail. The first two
        /// steps each swallow their own errors, so the refresh still runs.
        /// </summary>
        private void OnDocumentLoaded(DocumentEventArgs e)
        {
            PsiCollisionElement psiCollisionElement = GetOrCreatePsiCollisionElement();
            // This stays true unless some section view needed its plot rebuilt. The flag is passed
            // to SetModified at the end.
            bool withSolidGeometry = true;
            try
            {
                foreach (object obj2 in e.Document.Views)
                {
                    IView view = obj2 as IView;
                    if (view == null)
                    {
                        continue;
                    }
                    // Only section views are checked, and the search stops at the first
                    // Plot2DElement on the view's foil.
                    if (view.ViewMap.ViewMan is ViewManSection)
                    {
                        BView2D foil = view.ViewMap.ViewFoil as BView2D;
                        Plot2DElement plot2d = null;
                        if (foil != null)
                        {
                            foreach (BaseObject obj3 in foil.BaseObjectList)
                            {
                                plot2d = obj3 as Plot2DElement;
                                if (plot2d != null)
                                {
                                    break;
                                }
                            }
                            // Net, color and iso elements are removed first, so
                            // CreatePlot2DElements builds the new plot on a foil that holds none
                            // of these types. It is given the detail found on the document's
                            // active foil.
                            if (plot2d == null)
                            {
                                foil.BaseObjectList.RemoveByType(typeof(PsiNetElement), false);
                                foil.BaseObjectList.RemoveByType(typeof(PsiColorElement), false);
                                foil.BaseObjectList.RemoveByType(typeof(PsiIsoElement), false);
                                PsiTherm3D.CreatePlot2DElements(view, view.ViewMap as ViewMapGeo, PsiDetail3DElement.Find(e.Document.ActiveFoil), true);
                                // A single rebuilt section view is enough to pass false to
                                // SetModified later.
                                withSolidGeometry = false;
                            }
                        }
                    }
                }
            }
            catch
            {
            }
            try
            {
                // Walks groups, then the stories in each group, then each story's current foil.
                // Only ISuperElement3D objects whose ParentDetail is null are added, so elements
                // that already have a detail are not added twice.
                PsiDetail3DElement detail3d = PsiDetail3DElement.Find(e.Document.ActiveFoil);
                if (detail3d != null)
                {
                    foreach (object obj4 in e.Document.DocumentGroup.BaseObjectList)
                    {
                        if (!(obj4 is BGroup))
                        {
                            continue;
                        }
                        BGroup group = obj4 as BGroup;
                        if (group == null)
                        {
                            continue;
                        }
                        foreach (object obj5 in group.BaseObjectList)
                        {
                            BStory story = obj5 as BStory;
                            if (story != null)
                            {
                                foreach (object obj6 in story.CurrentFoil.BaseObjectList)
                                {
                                    if (!(obj6 is ISuperElement3D))
                                    {
                                        continue;
                                    }
                                    if (((ISuperElement3D) obj6).ParentDetail == null)
                                    {
                                        int num2 = detail3d.AddChildElement(obj6 as AECElement, false);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch
            {
            }
            // The detail is looked up again outside the try blocks, so this refresh runs even when
            // both loops failed.
            PsiDetail3DElement detail3dEl = PsiDetail3DElement.Find(e.Document.ActiveFoil);
            if (detail3dEl != null)
            {
                // Calls DefinitionsFinished(false) and PsiTherm3DCalced(true), then removes the
                // detail from the document's view manager and inserts it again. Finally
                // SetModified receives withSolidGeometry, which is true unless a section plot was
                // rebuilt.
                detail3dEl.DefinitionsFinished(false);
                detail3dEl.PsiTherm3DCalced(true);
                ((BaseObject) detail3dEl).Document.ViewManRemove(detail3dEl, false);
                ((BaseObject) detail3dEl).Document.ViewManInsert(detail3dEl, false);
                detail3dEl.SetModified(withSolidGeometry);
            }
        }

        private void OnDocumentWriting(DocumentCancelEventArgs e)
        {
        }

        private void OnDocumentClosing(DocumentCancelEventArgs e)
        {
        }

        /// <summary>
        /// After a save, and only when the licence check L(true) passes, writes the detail's file
        /// and then its mesh file. It then copies one output file onto a second path.
        /// </summary>
        private void OnDocumentWritten(DocumentEventArgs e)
        {
            if (PsiTherm3D.L(true))
            {
                PsiDetail3DElement detail3dEl = PsiDetail3DElement.Find(e.Document.ActiveFoil);
                if (detail3dEl != null)
                {
                    // Output is written only for a detail that has a mesh with at least one entry
                    // in _meshRefList. A null mesh ends the method at once.
                    if (detail3dEl.mesh3D == null)
                    {
                        return;
                    }
                    if (detail3dEl.mesh3D._meshRefList.Count >= 1)
                    {
                        // MashFileOut runs only if FileOut succeeded. Either failure shows the
                        // same message and skips the copy.
                        if (!detail3dEl.FileOut(false))
                        {
                            MessageBox.Show(ResourceHelper.GetString(A.CLL.L(0x21e9)));
                        }
                        else if (!detail3dEl.MashFileOut(false))
                        {
                            MessageBox.Show(ResourceHelper.GetString(A.CLL.L(0x21e9)));
                        }
                        else
                        {
                            // Both paths come from psi60OutPath, true for the source and false for
                            // the target. The same substring replacement is applied to each before
                            // the copy.
                            string str = detail3dEl.psi60OutPath(true);
                            string destFileName = detail3dEl.psi60OutPath(false);
                            str = str.Replace(A.CLL.L(0x2214), A.CLL.L(0x2221));
                            destFileName = destFileName.Replace(A.CLL.L(0x2214), A.CLL.L(0x2221));
                            // A missing source file is skipped silently. The copy overwrites the
                            // target, and any copy error is ignored.
                            if (File.Exists(str))
                            {
                                try
                                {
                                    File.Copy(str, destFileName, true);
                                }
                                catch
                                {
                                }
                            }
                        }
                    }
                }
            }
        }

        public static Boundary4108Table3D BoundaryTypeTable4108
        {
            get
            {
                return boundary4108Table;
            }
        }

        /// <summary>
        /// Version, Author and Description pass through AssemblyVersion, AssemblyCompany and
        /// AssemblyDescription unchanged.
        /// </summary>
        public string Version
        {
            get
            {
                return this.AssemblyVersion;
            }
        }

        public string Author
        {
            get
            {
                return this.AssemblyCompany;
            }
        }

        public string Description
        {
            get
            {
                return this.AssemblyDescription;
            }
        }

        /// <summary>
        /// Builds the display name from AssemblyProduct plus at most one suffix. The suffix depends
        /// on three things: whether the host is a student version, the value of t, and whether w
        /// equals one fixed key. A student host gets one of two suffixes, chosen by w.
        /// </summary>
        public string Name
        {
            get
            {
                string name = this.AssemblyProduct;
                if (Application.Version.Student)
                {
                    if (w == A.CLL.L(0x223e))
                    {
                        name += A.CLL.L(0x2247);
                    }
                    else
                    {
                        name += A.CLL.L(0x225c);
                    }
                }
                else
                {
                    // t is written by L, so the result depends on which licence check ran last.
                    // For example, after L sets t to 1, a w equal to the key adds no suffix. A t
                    // of 0 adds one of the two suffixes below, chosen by w.
                    long num = t;
                    if ((num >= 1L) && (num <= 3L))
                    {
                        if (w != A.CLL.L(0x223e))
                        {
                            name += A.CLL.L(0x2275);
                        }
                    }
                    else if (w == A.CLL.L(0x223e))
                    {
                        name += A.CLL.L(0x227a);
                    }
                    else
                    {
                        name += A.CLL.L(0x2289);
                    }
                }
                return name;
            }
        }

        public void Dispose()
        {
        }

        /// <summary>
        /// The same key, A.CLL.L(0x296), is passed to every licence-library call in this class.
        /// </summary>
        public string ApplicationID
        {
            get
            {
                return A.CLL.L(0x296);
            }
        }

        /// <summary>
        /// Shows a resource message. L calls it when the licence start-up returns a negative value.
        /// </summary>
        private static void M()
        {
            MessageBox.Show(ResourceHelper.GetString(A.CLL.L(0x229c)));
        }

        /// <summary>
        /// Returns the licence result and sets the static field t. A demo host passes at once and
        /// leaves t unchanged. When L is true the licence start-up runs first, and a negative
        /// result shows M's message and fails. A student host passes with t set to 1. Otherwise the
        /// result of IsLicensed is returned.
        /// </summary>
        internal static bool L(bool L)
        {
            if (Application.Version.IsDemo)
            {
                return true;
            }
            if (L && (SevLockApi.StartUp(A.CLL.L(0x296)) < 0))
            {
                M();
                return false;
            }
            if (Application.Version.Student)
            {
                t = 1L;
                return true;
            }
            // t is cleared before the query, so it stays 0 if IsLicensed throws.
            t = 0L;
            bool flag = SevLockHelper.IsLicensed(A.CLL.L(0x296), LR, Application.Version.LicenceNumber);
            long userOtherInfoL = SevLockHelper.UserOtherInfoL;
            // t is read from UserOtherInfoL whatever IsLicensed returned. For example, a value of
            // 0x13 sets t to 1 even when the method then returns false. Any value other than the
            // two listed sets t to 0.
            switch (userOtherInfoL)
            {
                case 0x13L:
                case 0x98967fL:
                    t = 1L;
                    break;

                default:
                    t = 0L;
                    break;
            }
            return flag;
        }

        /// <summary>
        /// Calls P first. A non-demo host with fewer than one trial day left is unlicensed.
        /// Otherwise the result comes from L(false), which skips the start-up step and its message.
        /// </summary>
        public bool IsLicensed
        {
            get
            {
                P();
                if (!Application.Version.IsDemo && (SevLockHelper.TrialDaysLeft(A.CLL.L(0x296)) < 1))
                {
                    return false;
                }
                return L(false);
            }
        }

        /// <summary>
        /// A demo host reports the application's own trial days. Any other host asks the licence
        /// library, using this plug-in's key.
        /// </summary>
        public int TrialDaysLeft
        {
            get
            {
                P();
                if (Application.Version.IsDemo)
                {
                    return Application.Version.TrialDaysLeft;
                }
                return SevLockHelper.TrialDaysLeft(A.CLL.L(0x296));
            }
        }

        /// <summary>
        /// A demo host is never expired. Otherwise access is initialised before HasExpired is
        /// asked. A nonzero answer means expired, and a failed L(false) also counts as expired.
        /// </summary>
        public bool TrialExpired
        {
            get
            {
                P();
                if (Application.Version.IsDemo)
                {
                    return false;
                }
                SevLockHelper.InitializeAccess(A.CLL.L(0x296), LR);
                if (SevLockApi.HasExpired() != 0)
                {
                    return true;
                }
                return !L(false);
            }
        }

        public bool ShowLicense
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// With a special edition, the licence is disabled when the base module is not licensed.
        /// Without one, only demo hosts disable it.
        /// </summary>
        public bool DisabledLicense
        {
            get
            {
                if (Application.Version.SpecialEditionName != null)
                {
                    return !Application.Version.BaseModulIsLicensed;
                }
                return Application.Version.IsDemo;
            }
        }

        public int ReadLicenseFile(string path)
        {
            try
            {
                return 1;
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
                return 0;
            }
        }

        public int LastErrorCode
        {
            get
            {
                // Access is initialised for this plug-in's key before the last error code is read.
                // The code is then cast to int.
                SevLockHelper.InitializeAccess(A.CLL.L(0x296), LR);
                return (int) SevLockApi.LastErrorCode();
            }
        }

        /// <summary>
        /// Handles two event descriptions in turn. eClickedConstructSolidGeometrie calls
        /// ConstructSolidGeometry on each child of the active detail. eClicked redraws through
        /// UpdateDrawing with the control's view and detail properties. Both need the event data to
        /// be a main control that has a view and detail properties. Any exception is logged.
        /// </summary>
        private static void OnChangeDrawingProperties(PsiEventArgs args)
        {
            try
            {
                if (args.description == ePsiEventArgsDescription.eClickedConstructSolidGeometrie)
                {
                    PsiTherm3DMainCrtl data = args.data as PsiTherm3DMainCrtl;
                    if (((data != null) && (data.TheViewRef != null)) && (data.PsiDetailProps != null))
                    {
                        PsiDetail3DElement element = GetActivePsiDetail3DElement();
                        if (element != null)
                        {
                            // The foreach casts each child to AECElement. A child of another type
                            // throws, and the outer catch logs the exception.
                            foreach (AECElement element2 in element.Children)
                            {
                                element2.ConstructSolidGeometry();
                            }
                        }
                    }
                }
                if (args.description == ePsiEventArgsDescription.eClicked)
                {
                    PsiTherm3DMainCrtl data = args.data as PsiTherm3DMainCrtl;
                    if (((data != null) && (data.TheViewRef != null)) && (data.PsiDetailProps != null))
                    {
                        IView theViewRef = data.TheViewRef;
                        PsiDetail3DProperties psiDetailProps = data.PsiDetailProps;
                        PsiDetail3DElement.UpdateDrawing(theViewRef, psiDetailProps);
                    }
                }
            }
            catch (Exception exception)
            {
                Logging.Log(null, A.CLL.L(0x22bf), exception, LoggingType.Error);
            }
        }

        /// <summary>
        /// Checks the event description against four cases in sequence: clearing results, clearing
        /// the mesh, printing, and rebuilding the isotherm plot. Exceptions are logged, except
        /// those raised while rebuilding the plot.
        /// </summary>
        private static void OnChangeCalculateProperties(PsiEventArgs args)
        {
            try
            {
                if (args.description == ePsiEventArgsDescription.eClickedAndClearCalculate)
                {
                    PsiDetail3DElement element = GetActivePsiDetail3DElement();
                    if ((element != null) && (element.DataMacroMesh != null))
                    {
                        // The calculation is cleared only when at least one heat flow exists, and
                        // UpdateInSolidManager follows directly.
                        if (element.DataMacroMesh.heatFlows.Count > 0)
                        {
                            element.ClearCalculation();
                            element.UpdateInSolidManager();
                        }
                    }
                }
                if (args.description == ePsiEventArgsDescription.eClickedAndClearMesh)
                {
                    PsiDetail3DElement el = GetActivePsiDetail3DElement();
                    if (el != null && el.DataMacroMesh != null)
                    {
                        // The mesh is cleared only when DataMacroMesh holds at least one
                        // coordinate, and UpdateInSolidManager follows directly.
                        if (el.DataMacroMesh.coords.Count > 0)
                        {
                            el.ClearMesh();
                            el.UpdateInSolidManager();
                        }
                    }
                }
                switch (args.description)
                {
                    case ePsiEventArgsDescription.eClickedPrintOut:
                        {
                            // For print-outs the sender is the main control and the data carries
                            // the report name. PrintReport prints nothing when either of these is
                            // null.
                            PsiTherm3DMainCrtl mainCtrl = args.sender as PsiTherm3DMainCrtl;
                            string printType = args.data as string;
                            PsiTherm3D.PrintReport(mainCtrl, printType);
                            break;
                        }
                }

                if (args.description == ePsiEventArgsDescription.eClickedChangeIsoThermDistance)
                {
                    // Errors in this step are swallowed by the inner catch and never reach the
                    // log.
                    try
                    {
                        PsiTherm3DMainCrtl data = args.data as PsiTherm3DMainCrtl;
                        if (((data != null) && (data.TheViewRef != null)) && (data.PsiDetailProps != null))
                        {
                            IView theViewRef = data.TheViewRef;
                            ViewMap2D viewMap = theViewRef.ViewMap as ViewMap2D;
                            if (viewMap != null)
                            {
                                BGroup foil = viewMap.ViewFoil;
                                // Only a 2D view whose foil holds a plot is handled.
                                // CreatePlotWithCutLettering rebuilds the plot in the 2D view
                                // manager, and then UpdateDrawing redraws the detail.
                                Plot2DElement plot2d = Plot2DElement.GetPlotData2DFromList(foil.BaseObjectList);
                                if (plot2d != null)
                                {
                                    plot2d.CreatePlotWithCutLettering(viewMap.ViewMan2D);
                                    PsiDetail3DElement.UpdateDrawing(theViewRef, data.PsiDetailProps);
                                }
                            }
                        }
                        else
                        {
                            return;
                        }
                    }
                    catch
                    {
                    }
                }
            }
            catch (Exception exception)
            {
                Logging.Log(null, A.CLL.L(0x22bf), exception, LoggingType.Error);
            }
        }

        /// <summary>
        /// Prints a report of the kind named by reportName. It needs the licence check, a view and the
        /// detail properties, and it stops with a message when the detail has not been calculated.
        /// </summary>
        private static void PrintReport(PsiTherm3DMainCrtl mainCtrl, string reportName)
        {
            if (PsiTherm3D.L(true))
            {
                if ((reportName != null) && ((mainCtrl != null) && (mainCtrl.TheViewRef != null)))
                {
                    if (mainCtrl.PsiDetailProps != null)
                    {
                        ProjectPlannerAdressData data = null;
                        PsiDetail3DElement element = GetActivePsiDetail3DElement();
                        if ((element == null) || !element.IsCalculated())
                        {
                            DialogResult result = MessageBox.Show(ResourceHelper.GetString(A.CLL.L(0x22d8)));
                            return;
                        }
                        if (element != null)
                        {
                            // The planner address data is taken from the document's data objects.
                            // When its OfficeLine is empty, a clone is edited in a dialog and
                            // copied back only on OK, so Cancel leaves the stored data unchanged.
                            data = (element.Document.DataObjects.GetTypedObject(typeof(ProjectPlannerAdressData)) as ProjectPlannerAdressData);
                        }
                        if (data != null)
                        {
                            if (data.OfficeLine.Length < 1)
                            {
                                ProjectPlannerAdressData data3 = data.Clone() as ProjectPlannerAdressData;
                                if (data3.ShowDialog() == DialogResult.OK)
                                {
                                    data.CopyValuesFrom(data3);
                                }
                            }
                        }
                        // The sources hold one report, the detail's protocol (ProtocolControl): each kind prints it.
                        ProtocolControl report = new ProtocolControl(mainCtrl);
                        // All four report keys lead to the same PrintProtocol call. Any other name
                        // prints nothing.
                        if (reportName == A.CLL.L(0x20d6))
                        {
                            report.PrintProtocol();
                        }
                        else if (reportName == A.CLL.L(0x230f))
                        {
                            report.PrintProtocol();
                        }
                        else if (reportName == A.CLL.L(0x232e))
                        {
                            report.PrintProtocol();
                        }
                        else if (reportName == A.CLL.L(0x2351))
                        {
                            report.PrintProtocol();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Points the main control, mainControl, at the current detail's properties for the given view. Errors
        /// are ignored.
        /// </summary>
        internal static void UpdateMainControl(IView view)
        {
            try
            {
                PsiDetail3DElement element = GetActivePsiDetail3DElement();
                if (element != null)
                {
                    // Without an active detail, the control keeps the reference it had before.
                    mainControl.SetPsiDetailPropertiesReference(element.DetailProps, view);
                }
            }
            catch
            {
            }
        }
    }
}
