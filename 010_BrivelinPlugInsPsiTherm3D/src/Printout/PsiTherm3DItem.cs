/*
 * Flattens one PsiDetail3DElement into a printout item. The constructor runs ConvertDetail, which
 * works in a fixed order: it builds one PerspectiveView per given view, copies the protocol lines
 * and header texts, and takes over the detail's result object. It then merges the super elements
 * into distinct materials with pictures, attaches a picture to each boundary result that has a
 * matching definition, numbers the U-value and psi-value rows, and copies the print switches. The
 * first view, if any, renders the material and boundary pictures; without views, material pictures
 * come from each material's brush. An exception stops the conversion where it occurs and is only
 * logged.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Threading;

using A;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Materials;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Utils;

namespace Brivelin.PlugIns.PsiTherm3D.Printout {
    public class PsiTherm3DItem {
        private string positionNum = "";
        private string positionName = "";
        private string remark1 = "";
        private string remark2 = "";
        private string remark3 = "";
        private string remark4 = "";
        /// <summary>
        /// All lists start empty and are cleared before ConvertDetail fills them, so their getters
        /// are not null unless a setter assigns null.
        /// </summary>
        private List<PerspectiveView> perspectiveList = new List<PerspectiveView>();
        private List<ProtocolText> protocolTextList = new List<ProtocolText>();
        private List<MaterialItem> materialList = new List<MaterialItem>();
        private List<ChiValue.UValueRowData> uValueList = new List<ChiValue.UValueRowData>();
        private List<ChiValue.PsiValueRowData> psiValueList = new List<ChiValue.PsiValueRowData>();
        /// <summary>
        /// Replaced in ConvertDetail by the detail's own ResultsPsiCalc object, so pictures
        /// attached through this item also land on the detail's result.
        /// </summary>
        private ResultPsi3DValuesClass resultsOfCalculation = new ResultPsi3DValuesClass();
        /// <summary>
        /// Its three switches are overwritten from the settings argument at the end of
        /// ConvertDetail; a failure earlier in the conversion leaves the defaults of true.
        /// </summary>
        private PrintoutSettings outputControl = new PrintoutSettings();

		/// <summary>
		/// Constructor for PsiTherm3DItem
		/// </summary>
        public PsiTherm3DItem(PsiDetail3DElement detail, PsiDetail3DProperties printoutSettings, List<BView2D> perspectiveViews) {
            // All the work happens here; because ConvertDetail catches every exception, a
            // constructed item may be partly filled, with later sections left at their field
            // defaults.
            ConvertDetail(detail, printoutSettings, perspectiveViews);
        }

		/// <summary>
		/// PositionNum
		/// </summary>
        public string PositionNum {
            get {
                return positionNum;
            }
            set {
                positionNum = value;
            }
        }

		/// <summary>
		/// PositionName
		/// </summary>
        public string PositionName {
            get {
                return positionName;
            }
            set {
                positionName = value;
            }
        }

		/// <summary>
		/// Remark1
		/// </summary>
        public string Remark1 {
            get {
                return remark1;
            }
            set {
                remark1 = value;
            }
        }

		/// <summary>
		/// Remark2
		/// </summary>
        public string Remark2 {
            get {
                return remark2;
            }
            set {
                remark2 = value;
            }
        }

		/// <summary>
		/// Remark3
		/// </summary>
        public string Remark3 {
            get {
                return remark3;
            }
            set {
                remark3 = value;
            }
        }

		/// <summary>
		/// Remark4
		/// </summary>
        public string Remark4 {
            get {
                return remark4;
            }
            set {
                remark4 = value;
            }
        }

		/// <summary>
		/// PerspectiveList
		/// </summary>
        public List<PerspectiveView> PerspectiveList {
            get {
                return perspectiveList;
            }
            set {
                perspectiveList = value;
            }
        }

		/// <summary>
		/// ProtocolTextList
		/// </summary>
        public List<ProtocolText> ProtocolTextList {
            get {
                return protocolTextList;
            }
            set {
                protocolTextList = value;
            }
        }

		/// <summary>
		/// MaterialList
		/// </summary>
        public List<MaterialItem> MaterialList {
            get {
                return materialList;
            }
            set {
                materialList = value;
            }
        }

		/// <summary>
		/// UValueList
		/// </summary>
        public List<ChiValue.UValueRowData> UValueList {
            get {
                return uValueList;
            }
            set {
                uValueList = value;
            }
        }

		/// <summary>
		/// PsiValueList
		/// </summary>
        public List<ChiValue.PsiValueRowData> PsiValueList {
            get {
                return psiValueList;
            }
            set {
                psiValueList = value;
            }
        }

		/// <summary>
		/// ResultsOfCalculation
		/// </summary>
        public ResultPsi3DValuesClass ResultsOfCalculation {
            get {
                return resultsOfCalculation;
            }
            set {
                resultsOfCalculation = value;
            }
        }

		/// <summary>
		/// OutputControl
		/// </summary>
        public PrintoutSettings OutputControl {
            get {
                return outputControl;
            }
            set {
                outputControl = value;
            }
        }

        /// <summary>
        /// Convert the given detail to PsiTherm3DItem.
        /// </summary>
        private void ConvertDetail(PsiDetail3DElement detail, PsiDetail3DProperties settings, List<BView2D> views) {
            try {
                // Edits the current thread culture's number format in place, so four decimal
                // digits stay in effect for later formatting on this thread; a read-only format is
                // skipped because setting it would throw.
                NumberFormatInfo numberFormat = Thread.CurrentThread.CurrentCulture.NumberFormat;
                if(!numberFormat.IsReadOnly) {
                    // Record with enough digits
                    numberFormat.NumberDecimalDigits = 4;
                }

                // *****************
                // Perspective list
                // *****************

                perspectiveList.Clear();
                // One PerspectiveView per entry, in the same order as views, so perspectiveList
                // and views have equal counts once this loop ends.
                foreach(BView2D item in views) {

                    PerspectiveView perspectiveItem = new PerspectiveView();

                    // Each view is cast to BGroup to search its objects for plot data, and to
                    // BView for its name and view; an item of another type throws and ends the
                    // conversion.
                    Plot2DElement pe = Plot2DElement.GetPlotData2DFromList(((BGroup)item).BaseObjectList);
                    if(pe != null) {
                        perspectiveItem.IsoStepDistance = pe.Plot2DProps.DrawIsoStepDistance;
                    }

                    perspectiveItem.Name = ((BView)item).ViewName;
                    // Four renderings of the same view in different modes, made by
                    // PictureMgr.CreatePicture; each result replaces the blank default picture.
                    perspectiveItem.PictureBoundary = Utils.PictureMgr.CreatePicture(PictureMgr.ModeType.Boundary, ((BView)item).View);
                    perspectiveItem.PictureGradient = Utils.PictureMgr.CreatePicture(PictureMgr.ModeType.Gradient, ((BView)item).View);
                    perspectiveItem.PictureHatched = Utils.PictureMgr.CreatePicture(PictureMgr.ModeType.Hatched, ((BView)item).View);
                    perspectiveItem.PictureIsotherm = Utils.PictureMgr.CreatePicture(PictureMgr.ModeType.Isotherm, ((BView)item).View);

                    perspectiveList.Add(perspectiveItem);
                }

                // ******************
                // Calculation Log
                // ******************

                protocolTextList.Clear();
                // The protocol strings are cast to List<string>, and each string becomes one
                // ProtocolText, in order.
                foreach(string item in (List<string>)detail.DetailProps.CalcProtocolStrings) {
                    protocolTextList.Add(new ProtocolText(item));
                }

                // For report output
                PsiDetail3DProperties detailProps = detail.DetailProps;
                this.PositionNum = detailProps.GenePosNum;
                this.PositionName = detailProps.GenePosName1;
                this.Remark1 = detailProps.RemarkText1;
                this.Remark2 = detailProps.RemarkText2;
                this.Remark3 = detailProps.RemarkText3;
                this.Remark4 = detailProps.RemarkText4;

                // Takes the detail's result object by reference, not as a copy, because it is a
                // class.
                ResultsOfCalculation = detail.ResultsPsiCalc;

                // A fresh result stands in for a missing one, so DeletePictures and the boundary
                // loop below do not hit null.
                if(this.ResultsOfCalculation == null)
                    this.ResultsOfCalculation = new ResultPsi3DValuesClass();

                BView2D view = null;
                // Because the counts are equal, view is non-null exactly when views is non-empty,
                // which the boundary section relies on when it reads view.View.
                if(this.perspectiveList.Count > 0)
                    view = views[0];

                // Every super element of the detail is scanned below; only each element's first
                // material counts, and holes and elements without an AECMaterial are skipped.
                List<ISuperElement3D> superElementList = detail.AllSuperElements();

                // ******************
                // Material list
                // ******************

                materialList.Clear();

                // local list of all different materials
                List<MaterialTuple> listMaterialItem = new List<MaterialTuple>();

                // Enumerate all superelements and get all different materials
                foreach(ISuperElement3D superElement in superElementList) {

                    // thermal conductivity of the material
                    AECMaterial material = superElement.SuperProps.Materials[0] as AECMaterial;

                    // is there a material to this sel/sef
                    if(material != null && !superElement.SuperProps.IsHole) {
                        // Orthotropic elements take their three conductivities from the super
                        // properties; all others use the material's ThermalConductivity for x, y
                        // and z alike.
                        MaterialItem newMaterialItem = null;

                        // add to list
                        if(superElement.SuperProps.IsOrthotropic)
                            newMaterialItem = new MaterialItem(material.Name, superElement.SuperProps.Lambda, superElement.SuperProps.LambdaY, superElement.SuperProps.LambdaZ, superElement.SuperProps.FillProps.CreateBrush());
                        else
                            newMaterialItem = new MaterialItem(material.Name, material.ThermalConductivity, material.ThermalConductivity, material.ThermalConductivity, superElement.SuperProps.FillProps.CreateBrush());

                        // Groups elements by material: a case-insensitive name match with all
                        // three conductivities within 1E-5 adds the element to the existing tuple,
                        // otherwise a new tuple starts. Example: Brick at 0.81 and brick at
                        // 0.810004 share one entry, while Brick at 0.82 gets a second entry with
                        // the same name.
                        MaterialTuple materialTupel = this.FindMaterial(listMaterialItem, newMaterialItem);
                        if(materialTupel == null) {
                            // Add material and super element
                            MaterialTuple tupel = new MaterialTuple(newMaterialItem);
                            tupel.SuperElements.Add(superElement);

                            listMaterialItem.Add(tupel);
                        }
                        else {
                            // add only list item
                            materialTupel.SuperElements.Add(superElement);
                        }
                    }
                }

                // create image for the material and add to the material list
                foreach(MaterialTuple materialTupel in listMaterialItem) {

                    // Without a view, the picture is filled from the material's brush; with one,
                    // the first view is rendered in material mode for all super elements grouped
                    // under that material.
                    if(view == null)
                        materialTupel.Material.PictureMaterial = materialTupel.Material.CreateMaterialPicture();
                    else
                        materialTupel.Material.PictureMaterial = Utils.PictureMgr.CreatePicture(Utils.PictureMgr.ModeType.Material, view.View, materialTupel.SuperElements);

                    // Added in first-seen order; the list is then sorted by name, ignoring case,
                    // with PsiTherm3DUtils.CompareMaterialItemByNameIgnoreCase.
                    materialList.Add(materialTupel.Material);
                }

                // Sort Ascending by name
                if(materialList != null && materialList.Count > 0) {
                    // Sort
                    materialList.Sort(new Comparison<MaterialItem>(PsiTherm3DUtils.CompareMaterialItemByNameIgnoreCase));
                }

                // Delete all pictures if exists
                this.ResultsOfCalculation.DeletePictures();

                // Boundary picture as always
                if(views.Count > 0) {
                    // The boundary definitions (type and table entries) of the detail's boundary
                    // elements.
                    List<Elements3D.Boundarys.BoundaryTypesTemp> boundaryDefinitions = detail.GetBoundaryDefinitions();

                    // count of BC
                    for(int i = 0; i < this.ResultsOfCalculation.BoundaryListPsiValues.Count; i++) {
                        // Pictures from an earlier conversion were disposed just before, so each
                        // result either gets a new picture here or keeps PictureBoundary3D as
                        // null.
                        Boundary3DItem boundary3D = this.ResultsOfCalculation.BoundaryListPsiValues[i];

                        // search for the BC test list. if exists a bc3D then create a boundary picture
                        Elements3D.Boundarys.BoundaryTypesTemp boundary3DElement = null;
                        // A definition matches a result when one of its entries carries the
                        // result's section number; the first match wins. A result with no match
                        // gets no picture.
                        foreach(Elements3D.Boundarys.BoundaryTypesTemp item in boundaryDefinitions) {
                            foreach(Elements3D.Boundarys.Boundary4108Entry entry in item.WL()) {
                                // A result whose Number was never set keeps the default of -1 and
                                // matches only an entry with that id.
                                if(entry.id == boundary3D.Number) {
                                    boundary3DElement = item;
                                    break;
                                }
                            }
                            if(boundary3DElement != null)
                                break;
                        }
                        if(boundary3DElement != null) {
                            // Create Boundary picture
                            boundary3D.PictureBoundary3D = Utils.PictureMgr.CreatePicture(Utils.PictureMgr.ModeType.BoundaryCondition3D, view.View, boundary3DElement);
                        }
                    }
                }

                // ******************
                // U-Values
                // ******************

                ChiValue.ChiValueData chiList = new ChiValue.ChiValueData(detail);

                // clear list, no sort
                uValueList.Clear();

                foreach(ChiValue.UValueRowData rowData in chiList.UValues) {
                    // Numbers are 1-based positions found by IndexOf in chiList.UValues, and they
                    // are written onto the row objects themselves. Example: rows A, B and C get 1,
                    // 2 and 3.
                    rowData.Number = chiList.UValues.IndexOf(rowData) + 1;
                    uValueList.Add(rowData);
                }

                // ******************
                // PSI-Values
                // ******************

                // clear list, no sort
                psiValueList.Clear();

                // Uses the same 1-based numbering as the U-values, taken from chiList.PsiValues,
                // and keeps the rows in their given order.
                foreach(ChiValue.PsiValueRowData rowData in chiList.PsiValues) {
                    rowData.Number = chiList.PsiValues.IndexOf(rowData) + 1;
                    psiValueList.Add(rowData);
                }

                // *******************************
                // Copy settings for printing
                // *******************************

                this.OutputControl.PrintWithCalcProtocol = settings.PrintWithCalcProtocol;
                // Taken from the settings argument, not from detail.DetailProps, so the caller
                // decides which parts print.
                this.OutputControl.PrintWithDataSheet = settings.PrintWithDataSheet;
                this.OutputControl.PrintWithInputData = settings.PrintWithInputData;
            }
            catch(Exception ex) {
                // Can be reached from any step above; work already done stays, the remaining steps
                // are skipped, and only the stack trace is logged.
                Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Search for the material
        /// </summary>
        private MaterialTuple FindMaterial(List<MaterialTuple> list, MaterialItem material) {

            // Linear search that returns the first matching tuple; the list is in insertion order,
            // so the earliest entry wins.
            foreach(MaterialTuple item in list) {

                // name equal
                if(string.Compare(material.Name, item.Material.Name, true) == 0) {

                    // Each conductivity axis must agree within 1E-5; a name match with any axis
                    // outside that range moves on to the next tuple instead of ending the search.
                    if(Math.Abs(material.LambdaX - item.Material.LambdaX) > 1E-5)
                        continue;
                    if(Math.Abs(material.LambdaY - item.Material.LambdaY) > 1E-5)
                        continue;
                    if(Math.Abs(material.LambdaZ - item.Material.LambdaZ) > 1E-5)
                        continue;

                    // found
                    return item;
                }
            }
            // Null tells ConvertDetail to start a new tuple for this material.
            return null;
        }

		/// <summary>
        /// Helper class: Combine the tupel material with his super elements
        /// </summary>     
        private class MaterialTuple {
            /// <summary>
            /// The MaterialItem built for the first element of the group; later matching elements
            /// only add to SuperElements, and their own MaterialItem and brush are not kept.
            /// </summary>
            public MaterialItem Material = null;
            public List<ISuperElement3D> SuperElements = new List<ISuperElement3D>();

            /// <summary>
            /// Constructor
            /// </summary>
            public MaterialTuple(MaterialItem material) {
                this.Material = material;
            }
        }
    }
}
