/*
 * Gathers everything a printout needs for one ψ-value detail into plain lists and values. The
 * constructor creates the calculation table and then runs Initialize, which reads the detail
 * element, its properties and its result objects in a fixed order: U-value sections, modules, the
 * ψ calculation table and protocol, header values, the optional multi-temperature room matrix with
 * rendered images, materials, heat sources, input geometry and output flags. Materials and input
 * areas are merged when their names match case-insensitively and their conductivities agree within
 * 1e-5, and Initialize writes 1-based material indices back onto the source elements. The two
 * rendering helpers build a temporary renderer for the detail, change draw flags on the live
 * elements around the render, and fall back to a resource image when rendering fails.
 */
using System;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;

namespace Brivelin.PlugIns.PsiTherm.Printout
{
    /// <summary>
    /// Fasst alle Daten für eine ψ-Value-Berechnung unter einem PsiThermItem zusammen.
    /// Dieses PsiThermItem beinhaltet z.B. auch die Bitmaps des PRINTZEUG-Moduls.
    /// </summary>
    public class PsiThermItem
    {
        #region private Members

        /// <summary>
        /// Placeholder images of 32×32 pixels with an alpha channel, initially fully transparent.
        /// Initialize never assigns these six fields, so they stay blank unless a caller sets them
        /// through the properties.
        /// </summary>
        private System.Drawing.Bitmap pictureBoundary = new System.Drawing.Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        private System.Drawing.Bitmap pictureHatched = new System.Drawing.Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        private System.Drawing.Bitmap pictureGradient = new System.Drawing.Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        private System.Drawing.Bitmap pictureIsotherm = new System.Drawing.Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        private System.Drawing.Bitmap pictureHeatFlow = new System.Drawing.Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        private System.Drawing.Bitmap pictureTemTable = new System.Drawing.Bitmap(32, 32, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

        /// <summary>
        /// Header texts start as empty strings. Initialize overwrites them with the detail's
        /// values, so they stay empty only if Initialize fails before the header section.
        /// </summary>
        private string positionNum = "";
        private string positionName = "";
        private string remark1 = "";
        private string remark2 = "";
        private string remark3 = "";
        private string remark4 = "";
        /// <summary>
        /// Filled from the detail's GeneLength during Initialize.
        /// </summary>
        private double valuePsiLenght = 0.0;
        /// <summary>
        /// Starts at 1.0 and is replaced by the detail's DrawIsoStepDistance during Initialize.
        /// </summary>
        private double isoStepDistance = 1.0;


        /// <summary>
        /// One entry per U-value section element, in the order returned by GetUValSectionElements.
        /// </summary>
        private System.Collections.Generic.List<UValueItem> uValueList = new System.Collections.Generic.List<UValueItem>();
        /// <summary>
        /// One entry per module symbol, attachments included, numbered from 1 in list order.
        /// </summary>
        private System.Collections.Generic.List<ModuleItem> moduleList = new System.Collections.Generic.List<ModuleItem>();

        /// <summary>
        /// Has no initializer; the constructor creates the list before Initialize calls Clear on
        /// it.
        /// </summary>
        private System.Collections.Generic.List<PsiValueCalcRow> psiValueCalcTable;
        private System.Collections.Generic.List<ProtocolText> protocolTextList = new System.Collections.Generic.List<ProtocolText>();
        /// <summary>
        /// Distinct materials after merging, sorted by the shared comparer and numbered from 1
        /// after sorting.
        /// </summary>
        private System.Collections.Generic.List<MaterialItem> materialList = new System.Collections.Generic.List<MaterialItem>();
        private System.Collections.Generic.List<HeatSourceItem> heatSourceList = new System.Collections.Generic.List<HeatSourceItem>();

        /// <summary>
        /// The three input-data lists are each filled inside their own try block and emptied again
        /// if that block throws, so a failure in one leaves the other two intact.
        /// </summary>
        private System.Collections.Generic.List<InputDataMaterialArea> inputData_AreaList = new System.Collections.Generic.List<InputDataMaterialArea>();
        private System.Collections.Generic.List<InputDataBoundary> inputData_BoundaryList = new System.Collections.Generic.List<InputDataBoundary>();
        private System.Collections.Generic.List<InputDataUValue> inputData_UValueList = new System.Collections.Generic.List<InputDataUValue>();

        /// <summary>
        /// Numeric code for the module calculation type: 0 none, 1 replacement, 2 reference, 3 real
        /// geometry. Unknown values map to 0.
        /// </summary>
        private int bb2ModuleCalcModus = 0;

        /// <summary>
        /// Default instances so the properties are non-null even before Initialize. Initialize also
        /// replaces a null result from the detail with a fresh instance.
        /// </summary>
        private ResultPsiValuesClass resultsPsiValueCalculation = new ResultPsiValuesClass();
        private ResultFValuesClass resultsFValueCalculation = new ResultFValuesClass();

        private PrintoutSettings outputControl = new PrintoutSettings();
        private L2DCalcItem l2dCalculation = new L2DCalcItem();

        #endregion   

        /// <summary>
        /// The PsiDetailProperties argument supplies the module calculation type, the print flags
        /// and the properties passed to the renderers. The detail's own PsiProps supply the header
        /// texts and the room matrix.
        /// </summary>
        public PsiThermItem(PsiDetailElement detail, PsiDetailProperties printoutSettings, IView srcView)
        {
            // Reset to 0 first; Initialize sets the final value from
            // printoutSettings.ModuleCalcType unless it throws before reaching that switch.
            this.Bb2ModuleCalcModus = 0;
            // Must run before Initialize, because Initialize calls Clear on this list and the
            // field has no initializer.
            this.PsiValueCalcTable = new System.Collections.Generic.List<PsiValueCalcRow>();
            // Any exception inside Initialize is logged there and not rethrown, so construction
            // always completes, possibly with only part of the data filled.
            this.Initialize(detail, printoutSettings, srcView);
        }

        #region public Members

        public System.Drawing.Bitmap PictureBoundary
        {
            get { return this.pictureBoundary; }
            set { this.pictureBoundary = value; }
        }
        public System.Drawing.Bitmap PictureHatched
        {
            get { return this.pictureHatched; }
            set { this.pictureHatched = value; }
        }
        public System.Drawing.Bitmap PictureGradient
        {
            get { return this.pictureGradient; }
            set { this.pictureGradient = value; }
        }
        public System.Drawing.Bitmap PictureIsotherm
        {
            get { return this.pictureIsotherm; }
            set { this.pictureIsotherm = value; }
        }
        public System.Drawing.Bitmap PictureHeatFlow
        {
            get { return this.pictureHeatFlow; }
            set { this.pictureHeatFlow = value; }
        }

        public System.Drawing.Bitmap PictureTemTable
        {
            get { return this.pictureTemTable; }
            set { this.pictureTemTable = value; }
        }

        public string PositionNum
        {
            get { return this.positionNum; }
            set { this.positionNum = value; }
        }
        public string PositionName
        {
            get { return this.positionName; }
            set { this.positionName = value; }
        }
        public string Remark1
        {
            get { return this.remark1; }
            set { this.remark1 = value; }
        }
        public string Remark2
        {
            get { return this.remark2; }
            set { this.remark2 = value; }
        }
        public string Remark3
        {
            get { return this.remark3; }
            set { this.remark3 = value; }
        }
        public string Remark4
        {
            get { return this.remark4; }
            set { this.remark4 = value; }
        }

        /// <summary>
        /// Length of the detail as read from GeneLength.
        /// </summary>
        public double ValuePsiLenght
        {
            get { return this.valuePsiLenght; }
            set { this.valuePsiLenght = value; }
        }

        /// <summary>
        /// Spacing of isotherms as read from DrawIsoStepDistance.
        /// </summary>
        public double IsoStepDistance
        {
            get { return this.isoStepDistance; }
            set { this.isoStepDistance = value; }
        }

        public System.Collections.Generic.List<UValueItem> UValueList
        {
            get { return this.uValueList; }
            set { this.uValueList = value; }
        }
        public System.Collections.Generic.List<ModuleItem> ModuleList
        {
            get { return this.moduleList; }
            set { this.moduleList = value; }
        }

        /// <summary>
        /// Rows in table order: an optional 2D row, then one row per U-value section, then one row
        /// per non-attachment module.
        /// </summary>
        public System.Collections.Generic.List<PsiValueCalcRow> PsiValueCalcTable
        {
            get { return this.psiValueCalcTable; }
            set { this.psiValueCalcTable = value; }
        }

        public System.Collections.Generic.List<ProtocolText> ProtocolTextList
        {
            get { return this.protocolTextList; }
            set { this.protocolTextList = value; }
        }
        public System.Collections.Generic.List<MaterialItem> MaterialList
        {
            get { return this.materialList; }
            set { this.materialList = value; }
        }
        public System.Collections.Generic.List<HeatSourceItem> HeatSourceList
        {
            get { return this.heatSourceList; }
            set { this.heatSourceList = value; }
        }
        public System.Collections.Generic.List<InputDataMaterialArea> InputData_AreaList
        {
            get { return this.inputData_AreaList; }
            set { this.inputData_AreaList = value; }
        }
        public System.Collections.Generic.List<InputDataBoundary> InputData_BoundaryList
        {
            get { return this.inputData_BoundaryList; }
            set { this.inputData_BoundaryList = value; }
        }
        public System.Collections.Generic.List<InputDataUValue> InputData_UValueList
        {
            get { return this.inputData_UValueList; }
            set { this.inputData_UValueList = value; }
        }
        /// <summary>
        /// Derived from ePsiThermModuleCalcType during Initialize; see the field for the mapping of
        /// codes.
        /// </summary>
        public int Bb2ModuleCalcModus
        {
            get { return this.bb2ModuleCalcModus; }
            set { this.bb2ModuleCalcModus = value; }
        }

        /// <summary>
        /// After Initialize these are never null, because a missing result object is replaced by a
        /// new empty one.
        /// </summary>
        public ResultPsiValuesClass ResultsPsiValueCalculation
        {
            get { return this.resultsPsiValueCalculation; }
            set { this.resultsPsiValueCalculation = value; }
        }
        public ResultFValuesClass ResultsFValueCalculation
        {
            get { return this.resultsFValueCalculation; }
            set { this.resultsFValueCalculation = value; }
        }
        public PrintoutSettings OutputControl
        {
            get { return this.outputControl; }
            set { this.outputControl = value; }
        }
        /// <summary>
        /// Holds the multi-temperature room picture, the room-to-room matrix and the ψ calculation
        /// lines. These stay at their defaults when multi-temperature calculation is off or the
        /// room list is empty.
        /// </summary>
        public L2DCalcItem L2dCalculation
        {
            get { return this.l2dCalculation; }
            set { this.l2dCalculation = value; }
        }

        #endregion

        #region private Functions

        /// <summary>
        /// Linear search for the first entry that has the same name, compared case-insensitively,
        /// and both conductivities within an absolute 1e-5. For example, "Beton" with 2.0/2.0
        /// matches "beton" with 2.000005/2.0, but not "Beton" with 2.0/1.9. Returns null when
        /// nothing matches, including for an empty list.
        /// </summary>
        private MaterialItem GetMaterial(System.Collections.Generic.List<MaterialItem> materialList, MaterialItem matToSearch)
        {
            foreach (MaterialItem item in materialList)
            {
                if (string.Compare(matToSearch.Name, item.Name, true) == 0)
                {
                    if (System.Math.Abs(matToSearch.Lambda - item.Lambda) <= 0.00001)
                    {
                        if (System.Math.Abs(matToSearch.LambdaY - item.LambdaY) <= 0.00001)
                            return item;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Same matching rule as GetMaterial, applied to InputData_AreaList. Returns the first
        /// matching entry or null.
        /// </summary>
        private InputDataMaterialArea GetInputData_Material(InputDataMaterialArea material)
        {
            System.Collections.Generic.List<InputDataMaterialArea> inputDataMatList = this.InputData_AreaList;
            foreach (InputDataMaterialArea item in inputDataMatList)
            {
                if (string.Compare(material.Name, item.Name, true) == 0)
                {
                    if (System.Math.Abs(material.Lambda - item.Lambda) <= 0.00001)
                    {
                        if (System.Math.Abs(material.LambdaY - item.LambdaY) <= 0.00001)
                            return item;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Renders the whole detail with room boundaries shown only as room numbers, for the
        /// multi-temperature room definition picture. The orgPsiProps argument is not read here.
        /// The method returns a bitmap on every path that completes: a failed render or an
        /// exception yields the fallback resource image.
        /// </summary>
        private System.Drawing.Bitmap CreateBmpTempView(PsiDetailElement orgelement, PsiDetailProperties orgPsiProps, IView orgView)
        {
            System.Drawing.Bitmap ret = null;
            try
            {
                // Both casts use 'as', so a view that is not 2D gives null here, and the resulting
                // exception is handled by the catch below.
                Brivelin.CyCore.ViewMap2D orgViewMap = orgView.ViewMap as Brivelin.CyCore.ViewMap2D;
                Brivelin.CyCore.ViewMan2D orgViewMan = orgView.ViewMap.ViewMan as Brivelin.CyCore.ViewMan2D;

                // The clone is taken before the three draw settings further down are changed on
                // the live PsiProps, and it is copied back after rendering.
                PsiDetailProperties props = orgelement.PsiProps.Clone() as PsiDetailProperties;
                PsiPrintBoxElement box = PsiPrintBoxElement.Find(orgelement.Foil);

                // The picture bounds depend on the print box found on the detail's foil and may be
                // null if the foil has none; the controller decides how to handle that.
                Brivelin.CyMath.Geo3D.BBox3 bbox = Brivelin.PlugIns.PsiTherm.Forms.FuExport.PsiExportController.GetPictureBounds(orgViewMan, orgelement, props, box);

                int topLeftX;
                int topLeftY;

                Brivelin.PlugIns.PsiTherm.Utils.RenderSqueezer dBmp;
                // Builds an offscreen renderer for the bounds. The top-left offsets are returned
                // but not used in this method.
                Brivelin.PlugIns.PsiTherm.Forms.FuExport.PsiExportController.CreateRenderer(orgViewMap, orgViewMan, orgelement, box, bbox,
                    out topLeftX, out topLeftY, out dBmp);

                Brivelin.CyCore.Visibility viz = dBmp.ViewMan.ViewVisibilities;
                // Start from the source view's exclusions, then force visible the element types
                // that make up the geometry and heat sources, and hide the result overlays, labels
                // and frame elements. Because the forced settings come after AddRange, they take
                // precedence over copied exclusions of the same types.
                viz.ExcludedBaseObjectTypes.Clear();
                viz.ExcludedBaseObjectTypes.AddRange(orgViewMan.ViewVisibilities.ExcludedBaseObjectTypes);
                viz.SetBaseObjectTypeVisible(typeof(SuperElementPoly));
                viz.SetBaseObjectTypeVisible(typeof(SuperElementRect));
                viz.SetBaseObjectTypeVisible(typeof(Elements.Boundarys.BoundaryElement));
                viz.SetBaseObjectTypeVisible(typeof(SuperCrossSecElement));
                viz.SetBaseObjectTypeVisible(typeof(HeatSourceElement));

                viz.SetBaseObjectTypeInvisible(typeof(PsiColorElement));
                viz.SetBaseObjectTypeInvisible(typeof(UValueSectionElement));
                viz.SetBaseObjectTypeInvisible(typeof(Elements.Text.TemperatureLabel));
                viz.SetBaseObjectTypeInvisible(typeof(PsiDetailElement));
                viz.SetBaseObjectTypeInvisible(typeof(PsiIsoElement));
                viz.SetBaseObjectTypeInvisible(typeof(PsiNetElement));
                viz.SetBaseObjectTypeInvisible(typeof(PsiPrintBoxElement));


                // These settings change the live detail's PsiProps, not the clone. CopyValuesFrom
                // further down writes the clone back after the render.
                orgelement.PsiProps.DrawFillTransparentFactor = 0.7; // TransparentFactor (0 = deckend, 1 = durchsichtig)
                orgelement.PsiProps.DrawSchematicRepresentation = true;
                orgelement.PsiProps.DrawFillElements = true;

                foreach (BaseObject baseObj in orgViewMap.ViewFoil.BaseObjectList)
                {
                    Elements.Boundarys.BoundaryElement bound = baseObj as Elements.Boundarys.BoundaryElement;
                    if (bound != null)
                    {
                        // DrawOnlyRoomNumber is switched on only while the representation is
                        // inserted and switched off straight afterwards, so the boundary shows
                        // just its room number in this picture.
                        bound.DrawOnlyRoomNumber = true;
                        dBmp.ViewMan.InsertRepresentation(baseObj);
                        bound.DrawOnlyRoomNumber = false;
                    }
                    else
                    {
                        dBmp.ViewMan.InsertRepresentation(baseObj);
                    }
                }

                // RenderImage may return an image that is not a Bitmap; the 'as' cast then gives
                // null and the fallback applies.
                ret = dBmp.RenderImage() as System.Drawing.Bitmap;
                if (ret == null)
                    ret = new System.Drawing.Bitmap(typeof(Brivelin.PlugIns.PsiTherm.PsiTherm), Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.IllegalShapeWasDrawn));

                // Runs only when no exception occurs; on the catch path the changed draw settings
                // are not copied back.
                orgelement.PsiProps.CopyValuesFrom(props);

                return ret;
            }
            catch (Exception ex)
            {
                // Only the stack trace is logged, not the exception message.
                Brivelin.PrilaZo.Logging.Log(null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return new System.Drawing.Bitmap(typeof(Brivelin.PlugIns.PsiTherm.PsiTherm), Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.IllegalShapeWasDrawn));
            }
        }

        /// <summary>
        /// Renders only the boundaries, drawing the selected room's boundaries in full and all
        /// others as room numbers, and overlays that room's FEM plot at half transparency when it
        /// has one. The roomMatrixIndex must be a valid index into RoomMatrix.RoomList; an invalid
        /// index throws and leads to the fallback image.
        /// </summary>
        private System.Drawing.Bitmap CreateBmpView_WithRoomColor(PsiDetailElement orgelement, PsiDetailProperties orgPsiProps, int roomMatrixIndex, IView orgView)
        {
            System.Drawing.Bitmap ret = null;
            try
            {
                Brivelin.CyCore.ViewMap2D orgViewMap = orgView.ViewMap as Brivelin.CyCore.ViewMap2D;
                Brivelin.CyCore.ViewMan2D orgViewMan = orgView.ViewMap.ViewMan as Brivelin.CyCore.ViewMan2D;

                PsiDetailProperties props = orgelement.PsiProps.Clone() as PsiDetailProperties;
                PsiPrintBoxElement box = PsiPrintBoxElement.Find(orgelement.Foil);

                Brivelin.CyMath.Geo3D.BBox3 bbox = Brivelin.PlugIns.PsiTherm.Forms.FuExport.PsiExportController.GetPictureBounds(orgViewMan, orgelement, props, box);

                int topLeftX;
                int topLeftY;

                Brivelin.PlugIns.PsiTherm.Utils.RenderSqueezer dBmp;
                Brivelin.PlugIns.PsiTherm.Forms.FuExport.PsiExportController.CreateRenderer(orgViewMap, orgViewMan, orgelement, box, bbox,
                    out topLeftX, out topLeftY, out dBmp);

                Brivelin.CyCore.Visibility viz = dBmp.ViewMan.ViewVisibilities;
                // Starts with no types visible and re-enables only boundary elements, unlike the
                // room definition picture, which copies the source view's exclusions.
                viz.SetNoTypesVisible();
                viz.SetBaseObjectTypeVisible(typeof(Elements.Boundarys.BoundaryElement));

                // The document is needed to create the colour element further down. It is taken
                // from the first foil object that has one and stays null if none does.
                Brivelin.CyCore.Document document = null;

                Brivelin.PlugIns.PsiTherm.L2DMatrix.L2DRoomData room = orgelement.PsiProps.RoomMatrix.RoomList[roomMatrixIndex];

                foreach (BaseObject baseObj in orgViewMap.ViewFoil.BaseObjectList)
                {
                    Elements.Boundarys.BoundaryElement bound = baseObj as Elements.Boundarys.BoundaryElement;
                    if (bound != null)
                    {
                        // A boundary belongs to the selected room when its RoomNumber equals the
                        // room's RoomID.
                        if (bound.BoundProps.RoomNumber == room.RoomID)
                        {
                            dBmp.ViewMan.InsertRepresentation(baseObj);
                        }
                        else
                        {
                            bound.DrawOnlyRoomNumber = true;
                            dBmp.ViewMan.InsertRepresentation(baseObj);
                            bound.DrawOnlyRoomNumber = false;
                        }
                    }
                    else
                    {
                        dBmp.ViewMan.InsertRepresentation(baseObj);
                    }

                    if (document == null)
                    {
                        if (baseObj.Document != null)
                            document = baseObj.Document;
                    }
                }

                // Rooms without a FEM plot get no colour overlay, so their picture shows only the
                // boundaries.
                if (room.FemPlot != null)
                {
                    Elements.PsiColorProperties psiColorProps = new PsiColorProperties(typeof(Elements.PsiColorProperties), 0);
                    Elements.PsiColorElement psiColorElement = new Elements.PsiColorElement(document, psiColorProps);
                    // The colour element is view-specific and draws the room's own plot at 0.5
                    // transparency.
                    psiColorElement.IsViewSpecific = true;
                    psiColorElement.OwnPlot = room.FemPlot;
                    psiColorElement.OwnDrawFillTransparentFactor = 0.5;
                    // The element is removed from the renderer's view manager before its 2D
                    // representation is inserted, so it is not added twice.
                    dBmp.ViewMan.RemoveBaseObject(psiColorElement, false);
                    psiColorElement.Insert2DRep(dBmp.ViewMan);
                    dBmp.ViewMan.InsertRepresentation(psiColorElement);
                }

                ret = dBmp.RenderImage() as System.Drawing.Bitmap;
                if (ret == null)
                    ret = new System.Drawing.Bitmap(typeof(Brivelin.PlugIns.PsiTherm.PsiTherm), Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.IllegalShapeWasDrawn));


                // Same copy-back as in CreateBmpTempView. This method changes no PsiProps draw
                // settings, so it restores the values that were cloned at the start.
                orgelement.PsiProps.CopyValuesFrom(props);

                return ret;
            }
            catch (Exception ex)
            {
                Brivelin.PrilaZo.Logging.Log(null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return new System.Drawing.Bitmap(typeof(Brivelin.PlugIns.PsiTherm.PsiTherm), Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.IllegalShapeWasDrawn));
            }

        }

        /// <summary>
        /// Linear search for the first boundary result whose Number equals indexNumber. Returns
        /// null when none matches, so the caller then falls back to a type name derived elsewhere.
        /// </summary>
        private BoundaryItem GetPsiBoundryResult(int indexNumber, Brivelin.PrilaZo.Collections.BaseList<BoundaryItem> boundaryList)
        {
            foreach (BoundaryItem bI in boundaryList)
            {
                if (bI.Number == indexNumber)
                    return bI;
            }
            return null;
        }

        /// <summary>
        /// Fills every list and value of this item from the detail. Each section clears its target
        /// list first, so calling this again replaces the data. The whole body runs inside one try
        /// block: an exception logs the stack trace and skips every later section, leaving those
        /// members at their previous or default values.
        /// </summary>
        private void Initialize(Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement orgelement, PsiDetailProperties printoutSettings, Brivelin.CyCore.IView orgView)
        {
            try
            {
                // This changes the NumberFormatInfo of the current thread's culture, so it affects
                // every later format of this thread that uses the default number of decimals, not
                // only this printout. A read-only instance is skipped, because setting a property
                // on one throws InvalidOperationException.
                System.Globalization.NumberFormatInfo nfo = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat;

                if (!nfo.IsReadOnly)
                    nfo.NumberDecimalDigits = 4;


                #region UValue Section

                this.UValueList.Clear();
                // The same section collection is reused for the ψ calculation rows and the U-value
                // input data below.
                Brivelin.CyCore.Collections.BaseObjectCollList uValueSections = orgelement.GetUValSectionElements();
                foreach (UValueSectionElement item in uValueSections)
                {
                    this.UValueList.Add(new UValueItem(item.UValProps.Lettering, item.UValProps.Lettering2, item.UValProps.UValueLenght, item.UValProps.UValue, item.UValProps.FxValue, item.UValProps.GetFxName(), item.UValProps.GetFxLongName()));
                }
                #endregion

                #region ModuleList

                this.ModuleList.Clear();
                System.Collections.Generic.List<PsiModuleSymbol> psiModuleSymbolList = orgelement.GetModuleSymbols();

                // Module numbers count every symbol, attachments included, so ModuleItem numbers
                // match the symbol order. The same variable is reused later for the calculation
                // table rows.
                int counter = 1;
                foreach (PsiModuleSymbol item in psiModuleSymbolList)
                {
                    PsiModuleProperties modP = item.PsiModuleProperties;
                    this.ModuleList.Add(new ModuleItem(counter, modP.IsAttachment, modP.Name, item.GetDescription(40), modP.GetReferencTypeName(), modP.L2D_mod_window, modP.L_mod_window, modP.L_x));
                    counter++;
                }
                #endregion

                #region Psi Values - Calculation Table
                this.PsiValueCalcTable.Clear();
                if (orgelement.ResultsPsiCalc != null)
                {
                    // The 2D row and all rows after it are added only when the two-dimensional
                    // coupling value exceeds 1e-06. With a zero or negative value the table stays
                    // empty, even if there are U-value sections or modules.
                    if (orgelement.ResultsPsiCalc.Value_L2D > 1e-06)
                    {
                        double psi2DValue = orgelement.ResultsPsiCalc.Value_L2D;

                        this.PsiValueCalcTable.Add(
                            new PsiValueCalcRow()
                            {
                                Nr = Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.PsiValue2d),
                                ShortName = Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.PolygonalLen),
                                Formula = String.Format(Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.psiValueFor2D), psi2DValue),
                                Value = psi2DValue
                            }
                            );


                        // The row number restarts at 1 for the U-value rows and continues through
                        // the module rows. For example, two sections and one module give rows 1, 2
                        // and 3 after the 2D row.
                        counter = 1;
                        foreach (UValueSectionElement item in uValueSections)
                        {
                            UValueSectionProperties uval = item.UValProps;

                            this.PsiValueCalcTable.Add(
                                new PsiValueCalcRow()
                                {
                                    Nr = (counter++).ToString(),
                                    ShortName = uval.Lettering.Length < 10 ? uval.Lettering : uval.Lettering.Substring(0, 10), // max 10 Zeichen
                                    Formula = String.Format(Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.psiValueForUValue), -uval.UValue, uval.UValueLenght, uval.FxValue),
                                    Value = -uval.UValue * uval.UValueLenght * uval.FxValue
                                }
                                );
                        }

                        foreach (PsiModuleSymbol item in psiModuleSymbolList)
                        {
                            PsiModuleProperties psiMod = item.PsiModuleProperties;
                            // Attachment modules appear in the module list but contribute no row
                            // here, and they do not use up a row number.
                            if (psiMod.IsAttachment == false)
                            {
                                string s = psiMod.Name;
                                if (psiMod.Name.Length > 10)
                                    s = psiMod.Name.Substring(0, Math.Min(psiMod.Name.Length, 10)); // max 10 Zeichen

                                this.PsiValueCalcTable.Add(
                                    new PsiValueCalcRow()
                                    {
                                        Nr = (counter++).ToString(),
                                        ShortName = s,
                                        Formula = String.Format(Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.psiValueForModule), -psiMod.L2D_mod_window, psiMod.L_mod_window, psiMod.L_x, psiMod.L_mod_window),
                                        Value = (-psiMod.L2D_mod_window) * (psiMod.L_mod_window + psiMod.L_x) / psiMod.L_mod_window
                                    }
                                    );
                            }
                        }

                    }
                }

                // The protocol lines are copied whether or not a ψ result exists.
                this.ProtocolTextList.Clear();
                foreach (string item in orgelement.PsiProps.CalcProtocolStrings)
                {
                    this.ProtocolTextList.Add(new ProtocolText(item));
                }
                #endregion

                #region Psi Values
                PsiDetailProperties prop = orgelement.PsiProps;

                this.PositionNum = prop.GenePosNum;
                this.PositionName = prop.GenePosName1;
                this.ValuePsiLenght = prop.GeneLength;
                this.IsoStepDistance = prop.DrawIsoStepDistance;

                this.Remark1 = prop.RemarkText1;
                this.Remark2 = prop.RemarkText2;
                this.Remark3 = prop.RemarkText3;
                this.Remark4 = prop.RemarkText4;

                // Converts the enum to the numeric code stored in Bb2ModuleCalcModus; the default
                // branch keeps unknown values at 0.
                switch (printoutSettings.ModuleCalcType)
                {
                    case ePsiThermModuleCalcType.none:
                        Bb2ModuleCalcModus = 0; break;
                    case ePsiThermModuleCalcType.replacement:
                        Bb2ModuleCalcModus = 1; break;
                    case ePsiThermModuleCalcType.reference:
                        Bb2ModuleCalcModus = 2; break;
                    case ePsiThermModuleCalcType.real_geometry:
                        Bb2ModuleCalcModus = 3; break;
                    default:
                        Bb2ModuleCalcModus = 0; break;
                }

                this.ResultsFValueCalculation = orgelement.ResultsFValCalc;
                this.ResultsPsiValueCalculation = orgelement.ResultsPsiCalc;

                // These assign the fields directly, so the boundary lookups further down can read
                // the result lists without a null check.
                if (this.ResultsFValueCalculation == null)
                    this.resultsFValueCalculation = new ResultFValuesClass();

                if (this.ResultsPsiValueCalculation == null)
                    this.resultsPsiValueCalculation = new ResultPsiValuesClass();
                #endregion

                #region Multi Temperature Calculation

                // The matrix section runs only when multi-temperature calculation is on and the
                // room matrix exists and has at least one room; otherwise L2dCalculation keeps its
                // defaults.
                if (prop.CalcWithMultiTemp)
                {
                    if (prop.RoomMatrix != null)
                    {
                        if (prop.RoomMatrix.RoomList.Count > 0)
                        {
                            // One render of the whole detail for the room definition picture,
                            // followed below by one render per room.
                            this.L2dCalculation.PictureRoomDefiniton = CreateBmpTempView(orgelement, printoutSettings, orgView);

                            L2DMatrixItem matrixItem = this.L2dCalculation.L2dMatrix;

                            matrixItem.L2dMatrixHeader.Name = Brivelin.PlugIns.PsiTherm.LangRes.ResourceHelper.GetString(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.matrix);

                            for (int l2dCalcCounter = 0; l2dCalcCounter < prop.RoomMatrix.RoomList.Count; l2dCalcCounter++)
                            {
                                // The header has a fixed number of columns. Rooms beyond that
                                // length get no header cell, although each room still gets its own
                                // matrix line below.
                                if (l2dCalcCounter < matrixItem.L2dMatrixHeader.values.Length)
                                    matrixItem.L2dMatrixHeader.values[l2dCalcCounter] = prop.RoomMatrix.RoomList[l2dCalcCounter].RoomID.ToString();
                            }

                            matrixItem.L2dMatrixLineList.Clear();
                            for (int roomIndex = 0; roomIndex < prop.RoomMatrix.RoomList.Count; roomIndex++)
                            {
                                L2DMatrixLine l2dMatrixLine = new L2DMatrixLine();
                                l2dMatrixLine.Name = prop.RoomMatrix.RoomList[roomIndex].RoomID.ToString();

                                for (int l2dCalcCounter = 0; l2dCalcCounter < prop.RoomMatrix.RoomList[roomIndex].HeatFlowList.Count; l2dCalcCounter++)
                                {
                                    // The header has a fixed length; columns beyond it get no
                                    // cell.
                                    if (l2dCalcCounter < matrixItem.L2dMatrixHeader.values.Length)
                                    {
                                        if (roomIndex != l2dCalcCounter)
                                        {
                                            // Casting to long cuts the heat flow to four decimals
                                            // toward zero before the sign is flipped for display.
                                            // For example, 1.234567 gives 12345.67, then 12345,
                                            // then 1.2345, shown as −1.2345.
                                            double heatFlowValue = (long)(prop.RoomMatrix.RoomList[roomIndex].HeatFlowList[l2dCalcCounter] * 10000.0) / 10000.0;
                                            l2dMatrixLine.values[l2dCalcCounter] = String.Format(Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.doubleFormat9_4), -heatFlowValue);
                                        }
                                        else
                                        {
                                            // A room's own cell on the diagonal shows the
                                            // localized minus text instead of a value.
                                            l2dMatrixLine.values[l2dCalcCounter] = Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.minus);
                                        }
                                    }
                                }

                                // Renders this room's coloured picture, so the number of renders
                                // grows with the number of rooms.
                                l2dMatrixLine.PictureGradientColor = CreateBmpView_WithRoomColor(orgelement, printoutSettings, roomIndex, orgView);
                                matrixItem.L2dMatrixLineList.Add(l2dMatrixLine);

                            }

                            this.L2dCalculation.L2dPsiCalcList.Clear();

                            L2DRoomMatrix roomMat = orgelement.PsiProps.RoomMatrix;
                            for (int psiCalcCounter = 0; psiCalcCounter < roomMat.PsiValueList.Count; psiCalcCounter++)
                            {
                                Brivelin.PlugIns.PsiTherm.L2DMatrix.L2DPsi psiValue = roomMat.PsiValueList[psiCalcCounter];
                                // Entries without the calculation flag or without any L2D terms
                                // are skipped. Number uses the position in PsiValueList plus one,
                                // so skipped entries leave gaps in the numbering.
                                if (psiValue.WithCalculation == false)
                                    continue;

                                if (psiValue.L2dList.Count < 1)
                                    continue;

                                L2DPsiCalcLine l2dLine = new L2DPsiCalcLine();

                                l2dLine.Number = psiCalcCounter + 1;
                                l2dLine.Name = psiValue.Remark;

                                // Suml2D is reset here but not accumulated in the loop; it is set
                                // from CalcSumL2Dij after the loop. SumQ, by contrast, is summed
                                // term by term.
                                l2dLine.Suml2D = 0; l2dLine.SumQ = 0;

                                foreach (L2Dij l2d in psiValue.L2dList)
                                {
                                    L2DRoomToRoomLine newLineL2D = new L2DRoomToRoomLine();

                                    // The indices i and j must be valid positions in RoomList; an
                                    // invalid index throws and ends Initialize through the outer
                                    // catch.
                                    Brivelin.PlugIns.PsiTherm.L2DMatrix.L2DRoomData room1 = roomMat.RoomList[l2d.i];
                                    Brivelin.PlugIns.PsiTherm.L2DMatrix.L2DRoomData room2 = roomMat.RoomList[l2d.j];

                                    newLineL2D.Name = Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.l2dRoomToRoom1) + room1.RoomID.ToString()
                                        + Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.l2dRoomToRoom2) + room2.RoomID.ToString() + Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.l2dRoomToRoom3);
                                    // L2D is the negated heat flow from room i to room j, and Q =
                                    // L2D × ΔT × factor. For example, a heat flow of −0.8 with ΔT
                                    // 20 and factor 1 gives L2D 0.8 and Q 16.
                                    newLineL2D.L2dValue = -roomMat.RoomList[l2d.i].HeatFlowList[l2d.j];
                                    newLineL2D.DeltaT = l2d.deltaT;
                                    newLineL2D.Factor = l2d.factor;

                                    newLineL2D.Q = newLineL2D.L2dValue * newLineL2D.DeltaT * newLineL2D.Factor;

                                    l2dLine.SumQ += newLineL2D.Q;
                                    l2dLine.L2dRoomToRoomList.Add(newLineL2D);
                                }


                                foreach (L2DUValue UVal in psiValue.L2dUValueList)
                                {
                                    L2DUValueLine lineUVal = new L2DUValueLine();
                                    lineUVal.Name = UVal.name;
                                    lineUVal.UValue = UVal.uValue;
                                    lineUVal.Lenght = UVal.lenght;
                                    lineUVal.Factor = UVal.factor;

                                    l2dLine.L2dUValueList.Add(lineUVal);
                                }

                                l2dLine.Suml2D = roomMat.PsiValueList[psiCalcCounter].CalcSumL2Dij(roomMat);
                                l2dLine.SumUValue = roomMat.PsiValueList[psiCalcCounter].CalcSumUVal_UxLxF();
                                // The ψ value is the sum of the L2D terms minus the U × L × F
                                // terms, both computed by the room matrix entry itself.
                                l2dLine.PsiValue = l2dLine.Suml2D - l2dLine.SumUValue;

                                this.L2dCalculation.L2dPsiCalcList.Add(l2dLine);
                            }
                        }
                    }
                }
                #endregion

                #region Elements  Materials
                Brivelin.CyCore.Collections.BaseObjectCollList tmpElements = new Brivelin.CyCore.Collections.BaseObjectCollList();
                Brivelin.CyCore.Collections.BaseObjectCollList tmpBoundarys = new Brivelin.CyCore.Collections.BaseObjectCollList();
                // Splits the foil objects into area elements and boundaries. The material,
                // heat-source and area-input sections read the first list; the boundary input
                // section reads the second.
                PsiDetailElement.SplitObjects(orgelement.Foil.BaseObjectList, tmpElements, tmpBoundarys);

                #region Material
                this.MaterialList.Clear();

                System.Collections.Generic.Dictionary<MaterialItem, System.Collections.Generic.List<ISuperElement>> matDic = new System.Collections.Generic.Dictionary<MaterialItem, System.Collections.Generic.List<ISuperElement>>();
                foreach (ISuperElement superElem in tmpElements)
                {
                    Brivelin.CyAEC.Materials.AECMaterial mat = superElem.SuperProps.Materials[0] as Brivelin.CyAEC.Materials.AECMaterial;
                    // Every element is first reset to index −1, so holes and elements whose first
                    // material is not an AECMaterial keep −1 after numbering.
                    superElem.SuperProps.MaterialIndex = -1;

                    if (mat != null)
                    {
                        if (superElem.SuperProps.IsHole == false)
                        {
                            MaterialItem tmpMat = null;
                            // Orthotropic elements use the element's own conductivities in x and
                            // y. Isotropic elements use the material's ThermalConductivity for
                            // both.
                            if (superElem.SuperProps.IsOrthotropic)
                                tmpMat = new MaterialItem(mat.Name, superElem.SuperProps.Lambda, superElem.SuperProps.LambdaY, superElem.SuperProps.FillProps.CreateBrush());
                            else
                                tmpMat = new MaterialItem(mat.Name, mat.ThermalConductivity, mat.ThermalConductivity, superElem.SuperProps.FillProps.CreateBrush());

                            MaterialItem found = GetMaterial(this.MaterialList, tmpMat);

                            // Every item added to MaterialList is added to matDic at the same time
                            // with the same instance, so a found item is always a key there. Later
                            // elements with a matching material join the first element's list.
                            if (found == null)
                            {
                                this.MaterialList.Add(tmpMat);
                                matDic.Add(tmpMat, new System.Collections.Generic.List<ISuperElement>() { superElem });
                            }
                            else if (matDic.ContainsKey(found))
                                matDic[found].Add(superElem);
                        }
                    }
                }

                if (this.MaterialList != null)
                {
                    if (this.MaterialList.Count > 0)
                    {
                        // Sorting happens before numbering, so the material numbers and the
                        // indices written to the elements follow the sorted order, starting at 1.
                        this.MaterialList.Sort(Brivelin.PlugIns.PsiTherm.Utils.PsiThermUtils.CompareMaterialItemByNameIgnoreCase);

                        for (int i = 0; i < MaterialList.Count; i++)
                        {
                            // Writes the 1-based material number onto every element that was
                            // merged into this material, linking the drawing to the printed
                            // material table.
                            foreach (ISuperElement superElem in matDic[MaterialList[i]])
                            {
                                superElem.SuperProps.MaterialIndex = i + 1;
                            }

                            MaterialList[i].Nr = i + 1;
                            MaterialList[i].PictureMaterial = MaterialList[i].CreateMaterialPicture();
                        }
                    }
                }
                #endregion

                #region HeatSource
                this.heatSourceList.Clear();
                foreach (BaseObject item in tmpElements)
                {
                    HeatSourceElement heatSource = item as HeatSourceElement;
                    if (heatSource != null)
                    {
                        HeatSourceProperties heatProp = heatSource.HeatSourceProps;
                        Shape2DProperties shape2DProp = heatSource.Shape2DProps;

                        // Heat sources with a UsedNumber of 0 or less are left out of the
                        // printout.
                        if (heatProp.UsedNumber > 0)
                        {
                            HeatSourceItem hItem = new HeatSourceItem();

                            hItem.Number = String.Format(Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.numberPlusBracket), heatProp.UsedNumber);
                            hItem.Name = heatProp.Name;

                            hItem.Width = shape2DProp.Width;
                            hItem.Height = shape2DProp.Height;

                            // f-value calculations print the source temperature; every other
                            // calculation type prints its conductivity instead.
                            if (orgelement.PsiProps.CalcType == Elements.ePsiThermTypeOfCalculation.fValue)
                                hItem.Temperature = heatProp.Temperature;
                            else
                                hItem.Lambda = heatProp.Lambda;

                            switch (shape2DProp.ShapeType)
                            {
                                case Shape2DProperties.eShapeType.rect: hItem.ShapeType = Brivelin.PlugIns.PsiTherm.LangRes.ResourceHelper.GetString(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.Rectangle); break;
                                case Shape2DProperties.eShapeType.ellipse: hItem.ShapeType = Brivelin.PlugIns.PsiTherm.LangRes.ResourceHelper.GetString(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.Ellipse); break;
                                case Shape2DProperties.eShapeType.doubleT: hItem.ShapeType = Brivelin.PlugIns.PsiTherm.LangRes.ResourceHelper.GetString(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.IShape); break;
                                // Shape types other than the three listed leave ShapeType at the
                                // value HeatSourceItem gives it.
                                default: break;
                            }

                            heatSourceList.Add(hItem);
                        }
                    }
                }
                #endregion

                #region InputData

                try
                {
                    #region Area
                    this.InputData_AreaList.Clear();
                    int counterInputMat = 0;
                    foreach (ISuperElement superElem in tmpElements)
                    {
                        Brivelin.CyAEC.Materials.AECMaterial mat = superElem.SuperProps.Materials[0] as Brivelin.CyAEC.Materials.AECMaterial;
                        if (mat != null)
                        {
                            if (superElem.SuperProps.IsHole == false)
                            {
                                InputDataMaterialArea inputMat = null;

                                // Orthotropic elements take the element's conductivities.
                                // Isotropic elements take the material's ThermalConductivity and
                                // ThermalConductivityY.
                                if (superElem.SuperProps.IsOrthotropic)
                                {
                                    inputMat = new InputDataMaterialArea("", mat.Name, superElem.SuperProps.Lambda, superElem.SuperProps.LambdaY, superElem.SuperProps.FillProps.CreateBrush());
                                    inputMat.PictureMaterial = inputMat.CreateMaterialPicture();
                                }
                                else
                                {
                                    inputMat = new InputDataMaterialArea("", mat.Name, mat.ThermalConductivity, mat.ThermalConductivityY, superElem.SuperProps.FillProps.CreateBrush());
                                    inputMat.PictureMaterial = inputMat.CreateMaterialPicture();
                                }

                                InputDataMaterialArea matToWrite = inputMat;

                                InputDataMaterialArea found = this.GetInputData_Material(inputMat);

                                // Only a new material gets a short name, made of the localized
                                // prefix and a running counter starting at 1. A matching entry is
                                // reused, so its geometry list collects the points of every
                                // element with that material.
                                if (found == null)
                                {
                                    counterInputMat++;
                                    string str = Brivelin.PlugIns.PsiTherm.LangRes.TF.L(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.ArrayElement) + counterInputMat.ToString();
                                    inputMat.ShortName = str;
                                    inputMat.PictureMaterial = inputMat.CreateMaterialPicture();

                                    InputData_AreaList.Add(inputMat);
                                }
                                else
                                {
                                    matToWrite = found;
                                }

                                foreach (Brivelin.CyMath.Geo2D.Poly2Ex poly2Ex in superElem.BoundPolys)
                                {
                                    for (int contourCounter = 0; contourCounter < poly2Ex.Contours.Count; contourCounter++)
                                    {
                                        Brivelin.CyMath.Geo2D.Poly2 poly = poly2Ex.Contours[contourCounter];

                                        for (int pointCounter = 0; pointCounter < poly.Points.Count; pointCounter++)
                                        {
                                            string orientationString = "";
                                            // Points are numbered from 1 within each contour. Only
                                            // the first point of a contour carries a label:
                                            // clockwise contours get the marker text, all others
                                            // the start text.
                                            if (pointCounter == 0)
                                            {
                                                if (poly.Winding == Brivelin.CyMath.Util.WindingRule.Clockwise)
                                                    orientationString = Brivelin.PlugIns.PsiTherm.LangRes.ResourceHelper.GetString(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.AreaMarker);
                                                else
                                                    orientationString = Brivelin.PlugIns.PsiTherm.LangRes.ResourceHelper.GetString(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.AreaStart);
                                            }

                                            GeometryCoordinate coords = new GeometryCoordinate(orientationString, pointCounter + 1, poly.Points[pointCounter].x, poly.Points[pointCounter].y);
                                            matToWrite.InputData_AreaGeometryList.Add(coords);
                                        }
                                    }
                                }
                            }
                        }
                    }
                    #endregion
                }
                catch
                {
                    // A failure anywhere in the area section empties the area list but leaves the
                    // material and heat-source data already built.
                    this.InputData_AreaList.Clear();
                }

                try
                {
                    #region Boundary
                    this.InputData_BoundaryList.Clear();
                    string mStart = Brivelin.PlugIns.PsiTherm.LangRes.ResourceHelper.GetString(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.MStart);
                    string mEnd = Brivelin.PlugIns.PsiTherm.LangRes.ResourceHelper.GetString(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.MEnd);

                    foreach (BaseObject item in tmpBoundarys)
                    {
                        Elements.Boundarys.BoundaryElement bound = item as Elements.Boundarys.BoundaryElement;

                        Brivelin.PlugIns.PsiTherm.Elements.Boundarys.Boundary4108Entry boundData = bound.BoundProps.Data;

                        // Default type code 2 and zero resistance and temperature are passed by
                        // reference. Adiabatic boundaries skip the calculation and keep these
                        // defaults, which only feed the fallback type name in ψ mode.
                        int psiBoundaryType = 2;
                        int fBoundaryType = 2;

                        double psiSru = 0.0;
                        double fSru = 0.0;
                        double psiTemp = 0.0;
                        double fTemp = 0.0;

                        if (boundData.type != BoundaryType.adiabat)
                        {
                            orgelement.CalculateSurfaceResistance(orgelement.PsiProps.CalcType, boundData.psiRs, boundData.psiTemp, ref psiBoundaryType, ref psiSru, ref psiTemp);
                            orgelement.CalculateSurfaceResistance(orgelement.PsiProps.CalcType, boundData.fRs, boundData.fTemp, ref fBoundaryType, ref fSru, ref fTemp);
                        }

                        // A boundary polygon with n points yields n−1 segment entries, one per
                        // consecutive pair of points. A polygon with fewer than two points yields
                        // none.
                        for (int boundaryCounter = 1; boundaryCounter < bound.Polygon.Points.Count; boundaryCounter++)
                        {
                            Brivelin.CyMath.Vector2 point1 = new Brivelin.CyMath.Vector2(bound.Polygon.Points[boundaryCounter - 1]);
                            Brivelin.CyMath.Vector2 point2 = new Brivelin.CyMath.Vector2(bound.Polygon.Points[boundaryCounter]);

                            InputDataBoundary inputBound = new InputDataBoundary();

                            // The segment's lettering is read at the segment's index, so
                            // LetteringList needs at least as many entries as there are segments.
                            inputBound.ShortName = bound.LetteringList[boundaryCounter - 1];
                            inputBound.Name = bound.BoundProps.Data.name2;

                            inputBound.Length = point1.GetDistanceTo(point2);

                            // The boundary number is the lettering without its first character.
                            // For example, "R3" gives 3. A single-character lettering, or a
                            // remainder that is not an integer, gives 1.
                            if (inputBound.ShortName.Length > 1)
                            {
                                string shortNumString = inputBound.ShortName.Remove(0, 1);
                                try
                                {
                                    inputBound.Number = Convert.ToInt32(shortNumString);
                                }
                                catch
                                {
                                    inputBound.Number = 1;
                                }
                            }
                            else
                                inputBound.Number = 1;

                            if (orgelement.PsiProps.CalcType == Elements.ePsiThermTypeOfCalculation.psiValue)
                            {
                                inputBound.Rs = bound.BoundProps.Data.psiRs;
                                inputBound.Temperature = bound.BoundProps.Data.psiTemp;

                                ResultPsiValuesClass psiVals = this.ResultsPsiValueCalculation;

                                // The result is matched by boundary number. When no result has
                                // that number, the type name comes from the type code calculated
                                // above.
                                BoundaryItem psiResult = this.GetPsiBoundryResult(inputBound.Number, psiVals.BoundaryListPsiValues);
                                if (psiResult != null)
                                {
                                    inputBound.HeatFlow = psiResult.HeatFlow_q;
                                    inputBound.Typ = psiResult.Typ;
                                }
                                else
                                    inputBound.Typ = DraraLio.Fem2DHeat.BoundaryFlowEntry.GetTypName(psiBoundaryType);
                            }
                            else
                            {
                                inputBound.Rs = bound.BoundProps.Data.fRs;
                                inputBound.Temperature = bound.BoundProps.Data.fTemp;

                                ResultFValuesClass fVals = this.ResultsFValueCalculation;

                                // In f-value mode a missing result falls back to a fixed localized
                                // type text rather than to the calculated type code.
                                BoundaryItem fResult = this.GetPsiBoundryResult(inputBound.Number, fVals.BoundaryListFValues);
                                if (fResult != null)
                                {
                                    inputBound.HeatFlow = fResult.HeatFlow_q;
                                    inputBound.Typ = fResult.Typ;
                                }
                                else
                                    inputBound.Typ = Brivelin.PlugIns.PsiTherm.LangRes.ResourceHelper.GetString(Brivelin.PlugIns.PsiTherm.LangRes.eLangRes.BndDamp);
                            }

                            // Both the ψ and the f-value boundary conditions are stored, whichever
                            // mode the detail uses, alongside the mode-specific Rs and temperature
                            // above.
                            inputBound.IsAdiabat = bound.BoundProps.Data.type == BoundaryType.adiabat;
                            inputBound.IsInside = (bound.BoundProps.Data.type == BoundaryType.inside) || (bound.BoundProps.Data.type == BoundaryType.insideFree);
                            inputBound.BoundaryColor = bound.BoundProps.Data.color;
                            inputBound.RsOnlyForPsi = bound.BoundProps.Data.psiRs;
                            inputBound.RsOnlyForFRSI = bound.BoundProps.Data.fRs;
                            inputBound.TemperatureOnlyForPsi = bound.BoundProps.Data.psiTemp;
                            inputBound.TemperatureOnlyForFRSI = bound.BoundProps.Data.fTemp;


                            // Every segment stores exactly two coordinates, numbered 1 and 2, with
                            // the localized start and end labels.
                            GeometryCoordinate coord1 = new GeometryCoordinate(mStart, 1, point1.x, point1.y);
                            GeometryCoordinate coord2 = new GeometryCoordinate(mEnd, 2, point2.x, point2.y);

                            inputBound.InputData_BoundaryGeometryList.Add(coord1);
                            inputBound.InputData_BoundaryGeometryList.Add(coord2);

                            InputData_BoundaryList.Add(inputBound);
                        }
                    }

                    #endregion
                }
                catch
                {
                    // A failure in any boundary empties the whole boundary list, including the
                    // entries already added.
                    this.InputData_BoundaryList.Clear();
                }

                try
                {
                    #region UValue SectionInput
                    this.InputData_UValueList.Clear();

                    foreach (UValueSectionElement item in uValueSections)
                    {
                        InputDataUValue inputUValue = new InputDataUValue(item.UValProps.Lettering, item.UValProps.Lettering2, item.UValProps.UValueLenght, item.UValProps.UValue, item.UValProps.FxValue, item.UValProps.GetFxName(), item.UValProps.GetFxLongName());

                        Brivelin.CyMath.Vector2 vecOrg = new Brivelin.CyMath.Vector2(item.EndPoint - item.StartPoint);
                        // The direction angle in degrees from start to end point, in the range
                        // −180 to 180. For example, from (0,0) to (0,2) gives 90, and to (−1,0)
                        // gives 180.
                        double angle = Math.Atan2(vecOrg.y, vecOrg.x) * 180.0 / Math.PI;

                        GeometryUValuePosition pos = new GeometryUValuePosition(item.StartPoint.x, item.StartPoint.y, angle);

                        inputUValue.InputData_UValueGeometryList.Add(pos);

                        this.InputData_UValueList.Add(inputUValue);
                    }
                    #endregion
                }
                catch
                {
                    this.InputData_UValueList.Clear();
                }
                #endregion

                #endregion

                #region Outputsetting
                // Only these three print flags are copied. They are reached only if no earlier
                // step outside the inner try blocks has thrown.
                this.OutputControl.PrintWithCalcProtocol = printoutSettings.PrintWithCalcProtocol;
                this.OutputControl.PrintWithDataSheet = printoutSettings.PrintWithDataSheet;
                this.OutputControl.PrintWithInputData = printoutSettings.PrintWithInputData;
                #endregion
            }
            catch (Exception ex)
            {
                // Logged with this instance as the source; members filled before the failure keep
                // their values.
                Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
            }
        }

        #endregion
    }
}
