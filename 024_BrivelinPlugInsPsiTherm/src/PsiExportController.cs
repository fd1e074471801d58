/*
 * Prints and designs List & Label reports for the PsiTherm detail shown in the main control, and
 * renders the pictures those reports contain. The constructor takes the main control's ListLabel
 * instance, picks its language from the current culture and caches the project's site and planner
 * address data. It also subscribes OnAutoDefineNewPage, which fills the page variables from that
 * cached state. PrintWithOptions and DesignTemplate both build PsiThermItem rows through
 * CreatePrintItems, resolve the template path through GetFilenameToPrintForPage3 and bind the rows
 * before calling Print or Design. Each row's pictures come from CreatePictureFromSettings, which
 * shares GetPictureBounds and CreateRenderer with CreatePicture, changes the live detail's
 * PsiProps to suit the picture and copies a saved clone back once the bitmap is rendered. The
 * static text gm, built by the constructor, is drawn centred on every picture when PsiTherm.ag is
 * below 1.
 */
using System;using System.Collections.Generic;using System.Drawing;using System.IO;using System.Windows.Forms;using Brivelin.CyAEC;using Brivelin.CyCore;using Brivelin.CyCore.Collections;using Brivelin.CyCore.Graphics2D;using Brivelin.CyCore.Text;using Brivelin.CyCore.V2D;using Brivelin.CyGUI;using Brivelin.CyGUI.Drawing;using Brivelin.CyMath;using Brivelin.CyMath.Geo2D;using Brivelin.CyMath.Geo3D;using Brivelin.PrilaZo;using Brivelin.PrilaZo.IO;using Brivelin.PrilaZo.Win32;using Brivelin.PlugIns.PsiTherm.Elements;using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;using Brivelin.PlugIns.PsiTherm.Forms;using Brivelin.PlugIns.PsiTherm.Printout;using combit.ListLabel23;using A;using Brivelin.PlugIns.PsiTherm.Utils;
namespace Brivelin.PlugIns.PsiTherm.Forms.FuExport{internal class PsiExportController{ 
/// <summary>
/// Every detail lookup outside the constructor goes through
/// MainControl.TheViewRef.ViewMap.ViewFoil.BaseObjectList, so it always reflects the view's current
/// foil.
/// </summary>
public PsiThermMainCrtl MainControl;
/// <summary>
/// Assigned from mainControl.listLabel rather than created here, so the language, event handler and
/// data binding set by this class all apply to the main control's instance.
/// </summary>
public ListLabel gf;
/// <summary>
/// Set only by the constructor, from the detail's document data objects, and read by
/// OnAutoDefineNewPage on every page.
/// </summary>
private ProjectSiteAdressData siteAddress;
private ProjectPlannerAdressData plannerAddress;
/// <summary>
/// The detail found at construction time; OnAutoDefineNewPage reads its print start number and page
/// unit text from it, while the other methods look the detail up again on each call.
/// </summary>
private PsiDetailElement detailElement;
/// <summary>
/// Its flags L and M and its bitmap P are filled by the constructor and passed unchanged as report
/// variables on every page.
/// </summary>
private PlannerLogo logoInfo;
/// <summary>
/// The key and value of one report variable pair; the value is replaced by the licence company from
/// the application version before the constructor finishes.
/// </summary>
private string licenceCompanyKey;
private string licenceCompany;
public PsiExportController(PsiThermMainCrtl mainControl)
{
logoInfo = new PlannerLogo();
licenceCompanyKey = TF.L(31352);
licenceCompany = "";
this.MainControl = mainControl;
gf = mainControl.listLabel;
string currentName = System.Windows.Forms.Application.CurrentCulture.Name;
// IndexOf counts a match anywhere in the culture name. The German test runs first, and any culture
// matching neither text falls back to English.
if (currentName.IndexOf(TF.L(31379)) >= 0)
{
gf.Language = LlLanguage.German;
}
else
{
if (currentName.IndexOf(TF.L(31386)) >= 0)
{
gf.Language = LlLanguage.Polish;
}
else
{
gf.Language = LlLanguage.English;
}
}
licenceCompany = Brivelin.CyCore.Application.Version.LicenceCompany;
// gm and gn are static, so each new controller resets them to empty and rebuilds them from the
// same TF.L pieces. CreatePicture and CreatePictureFromSettings read gm.
gm = "";
gm += TF.L(31393);
gm += TF.L(31396);
gm += TF.L(29865);
gm += TF.L(6542);
gn = "";
gn += TF.L(31393);
gn += TF.L(31399);
gn += TF.L(31402);
gn += TF.L(31405);
gn += TF.L(31408);
gn += TF.L(31399);
gn += TF.L(31411);
gn += TF.L(31414);
gn += TF.L(31417);
gn += TF.L(31405);
gn += TF.L(31420);
// Removing before adding keeps this instance's handler attached at most once to the shared
// ListLabel, even if the subscription code runs again.
gf.AutoDefineNewPage -= OnAutoDefineNewPage;
gf.AutoDefineNewPage += OnAutoDefineNewPage;
// When no detail is found, siteAddress and plannerAddress stay null.
detailElement = PsiDetailElement.Find(mainControl.TheViewRef.ViewMap.ViewFoil.BaseObjectList);
if (detailElement != null)
{
siteAddress = detailElement.Document.DataObjects.GetTypedObject(typeof(ProjectSiteAdressData)) as ProjectSiteAdressData;
plannerAddress = detailElement.Document.DataObjects.GetTypedObject(typeof(ProjectPlannerAdressData)) as ProjectPlannerAdressData;
}
// The logo is considered only when PsiTherm.ai contains the TF.L(31423) text. L records that this
// test passed, and M records whether the embedded resource bitmap loaded. A load failure is logged
// and leaves M false and P unset.
if (PsiTherm.ai != null)
{
if (PsiTherm.ai.IndexOf(TF.L(31423)) >= 0)
{
logoInfo.L = true;
try
{
logoInfo.P = new System.Drawing.Bitmap(typeof(PsiTherm), TF.L(31438));
logoInfo.M = (logoInfo.P != null);
}
catch (System.Exception ex)
{
logoInfo.M = false;
Logging.Log(this, ex.StackTrace, LoggingType.Error);
}
}
}
}
internal static string gm = "";
internal static string gn = "";
/// <summary>
/// List &amp; Label raises this event for each new page. If reading any value throws, for example
/// because no detail or address was found at construction, the error is logged and a message box is
/// shown. Variables added before the failure stay added.
/// </summary>
private void OnAutoDefineNewPage(object sender, AutoDefineNewPageEventArgs e)
{
try
{
gf.Variables.Add(TF.L(30563), siteAddress.Title);
gf.Variables.Add(TF.L(30598), siteAddress.Name);
gf.Variables.Add(TF.L(30631), siteAddress.Street1);
gf.Variables.Add(TF.L(30670), siteAddress.Street2);
gf.Variables.Add(TF.L(30709), siteAddress.Town);
gf.Variables.Add(TF.L(30742), siteAddress.Remarks);
// The office line has three sources in order: a student version uses the licence company, then
// SevLockHelper.FixOfficeLine is used if it is longer than one character, and otherwise the
// planner address supplies it. A one-character FixOfficeLine such as "X" therefore falls through
// to the planner address.
if (Brivelin.CyCore.Application.Version.Student)
{
gf.Variables.Add(TF.L(30781), Brivelin.CyCore.Application.Version.LicenceCompany);
}
else if (SevLockHelper.FixOfficeLine != null && SevLockHelper.FixOfficeLine.Length > 1)
{
gf.Variables.Add(TF.L(30781), SevLockHelper.FixOfficeLine);
}
else
{
gf.Variables.Add(TF.L(30781), plannerAddress.OfficeLine);
}
gf.Variables.Add(TF.L(30826), PsiTherm.Boundary4108Table.region);
gf.Variables.Add(TF.L(30863), logoInfo.L);
gf.Variables.Add(TF.L(30934), logoInfo.M);
gf.Variables.Add(TF.L(30989), logoInfo.P);
gf.Variables.Add(TF.L(31050), detailElement.PsiProps.PrintStartNumber);
gf.Variables.Add(TF.L(31099), detailElement.PsiProps.PrintPageUnitText);
gf.Variables.Add(licenceCompanyKey, licenceCompany);
// This variable is true only when PsiTherm.ag is exactly 5.
bool isLicenceLevelFive = PsiTherm.ag == 5L;
gf.Variables.Add(TF.L(31150), isLicenceLevelFive);
}
catch (System.Exception ex)
{
Logging.Log(this, ex.StackTrace, LoggingType.Error);
DialogResult dialogResult = MessageBox.Show(ResourceHelper.GetString(TF.L(13767)));
}
}
/// <summary>
/// Sets CalcType and CalcWithMultiTemp for the duration of the call only, so that
/// ChooseTemplateFile stores the chosen file in the slot for the requested calculation. The finally
/// block restores both original values whatever happens. Returns false for null props or an
/// exception. A cancelled dialog still returns true, because ChooseTemplateFile returns true in
/// that case.
/// </summary>
public static bool ChoseOtherTemplate(ePsiThermTypeOfCalculation calcType, bool calcWithMultiTemp, PsiDetailProperties props)
{
if (props == null)
{
return false;
}
ePsiThermTypeOfCalculation previousCalcType = props.CalcType;
bool previousCalcWithMultiTemp = props.CalcWithMultiTemp;
try
{
props.CalcType = calcType;
props.CalcWithMultiTemp = calcWithMultiTemp;
if (!ChooseTemplateFile(props))
{
return false;
}
return true;
}
catch (System.Exception)
{
return false;
}
finally
{props.CalcWithMultiTemp = previousCalcWithMultiTemp;props.CalcType = previousCalcType;}

}public static bool ChooseTemplateFile(PsiDetailProperties props){try{
// ChooseTemplateFile opens the report-template dialog on the file that GetFilenameToPrintForPage3
// would print now. On OK, psiValue without multi-temperature stores to PrintTemplateFilenamePsi,
// psiValue with it stores to PrintTemplateFilenameL2DMat and fValue stores to
// PrintTemplateFilenamefRSI. Other calculation types store nothing. Returns true for both OK and
// cancel, and false only when something throws.
CyOpenFileDialog openFileDialog = new CyOpenFileDialog(CyFileType.ReportTemplate);
openFileDialog.InitialFile = GetFilenameToPrintForPage3(props);
if (openFileDialog.ShowDialog() == DialogResult.OK)
{
switch (props.CalcType)
{
case ePsiThermTypeOfCalculation.psiValue:
if (!props.CalcWithMultiTemp)
{
props.PrintTemplateFilenamePsi = openFileDialog.ChosenFile;
}
else
{
props.PrintTemplateFilenameL2DMat = openFileDialog.ChosenFile;
}
break;
case ePsiThermTypeOfCalculation.fValue:
props.PrintTemplateFilenamefRSI = openFileDialog.ChosenFile;
break;
}
}
return true;
}
catch (System.Exception)
{
return false;
}
}
/// <summary>
/// Opens the printout dialog seeded from the detail's PsiProps. The five options are written back
/// only when the dialog reports ContinueToPrint, so cancelling leaves the properties unchanged.
/// </summary>
public void PrintWithOptions()
{
try
{
PsiDetailElement detail = PsiDetailElement.Find(MainControl.TheViewRef.ViewMap.ViewFoil.BaseObjectList);
if (detail == null)
{
MessageBox.Show(ResourceHelper.GetString(TF.L(21424)));
return;
}
PsiPrintoutDlg printoutDialog = new PsiPrintoutDlg();
printoutDialog.PrintWithDataSheet = detail.PsiProps.PrintWithDataSheet;
printoutDialog.PrintWithInputData = detail.PsiProps.PrintWithInputData;
printoutDialog.PrintWithCalcProtocol = detail.PsiProps.PrintWithCalcProtocol;
printoutDialog.PrintStartNumber = detail.PsiProps.PrintStartNumber;
printoutDialog.PrintPageUnitText = detail.PsiProps.PrintPageUnitText;
DialogResult dialogResult = printoutDialog.ShowDialog();
if (!printoutDialog.ContinueToPrint)
{
return;
}
detail.PsiProps.PrintWithDataSheet = printoutDialog.PrintWithDataSheet;
detail.PsiProps.PrintWithInputData = printoutDialog.PrintWithInputData;
detail.PsiProps.PrintWithCalcProtocol = printoutDialog.PrintWithCalcProtocol;
detail.PsiProps.PrintStartNumber = printoutDialog.PrintStartNumber;
detail.PsiProps.PrintPageUnitText = printoutDialog.PrintPageUnitText;
// CreatePrintItems reads the print options just stored, so this call has to follow the write-back
// above.
List<PsiThermItem> items = CreatePrintItems();
if (items.Count < 1)
{
DialogResult emptyResult = MessageBox.Show(ResourceHelper.GetString(TF.L(21424)));
return;
}
// The template path is resolved before the binding. When the file is missing, GetTemplateFilename
// has already shown its message and returns null.
string mainReportFilename = GetTemplateFilename();
// The data binding and AutoProjectFile are set on gf before Print, which renders the rows bound
// here; OnAutoDefineNewPage adds the page variables while it runs.
gf.SetDataBinding(items, string.Empty);
gf.AutoMasterMode = LlAutoMasterMode.AsVariables;
gf.LicensingInfo = TF.L(31189);
gf.AutoProjectFile = mainReportFilename;
gf.Print(LlProject.List, mainReportFilename, false);
}
catch (System.Exception ex)
{
Logging.Log(this, ex.StackTrace, LoggingType.Error);
DialogResult errorResult = MessageBox.Show(ResourceHelper.GetString(TF.L(13767)));
}
}
/// <summary>
/// Starts from the first default path registered for the ReportTemplate file type. A culture name
/// different from TF.L(31200) is appended as a subfolder, so a culture named fr-FR, if it differs
/// from that text, gives the default path joined with fr-FR. The props parameter is not read.
/// </summary>
private static string GetTemplateDirectory(PsiDetailProperties props)
{
string directory = IOManager.IORegistry[CyFileType.ReportTemplate].DefaultPaths[0].Path;
string currentName = System.Windows.Forms.Application.CurrentCulture.Name;
if (currentName != TF.L(31200))
{
directory = System.IO.Path.Combine(directory, currentName);
}
return directory;
}
/// <summary>
/// Resolves the template for the current calculation type. A non-empty stored filename is returned
/// exactly as stored, without any directory. A null or empty stored name selects a TF.L default
/// name, which is joined to GetTemplateDirectory.
/// </summary>
internal static string GetFilenameToPrintForPage3(PsiDetailProperties props){string defaultFilename = "";string templateFilename = "";ePsiThermTypeOfCalculation calcType = props.CalcType;switch (calcType){case ePsiThermTypeOfCalculation.psiValue:
if (!props.CalcWithMultiTemp)
{
// The psiValue case checks two slots: the Psi template without multi-temperature, and the L2DMat
// template with it.
if (props.PrintTemplateFilenamePsi == null || props.PrintTemplateFilenamePsi.Length < 1)
{
defaultFilename = TF.L(31211);
}
else
{
templateFilename = props.PrintTemplateFilenamePsi;
}
}
else if (props.PrintTemplateFilenameL2DMat == null || props.PrintTemplateFilenameL2DMat.Length < 1)
{
defaultFilename = TF.L(31244);
}
else
{
templateFilename = props.PrintTemplateFilenameL2DMat;
}
break;
case ePsiThermTypeOfCalculation.fValue:
if ((props.PrintTemplateFilenamefRSI == null) || (props.PrintTemplateFilenamefRSI.Length < 1))
{
defaultFilename = TF.L(31283);
}
else
{
templateFilename = props.PrintTemplateFilenamefRSI;
}
break;}
// A calculation type other than psiValue or fValue leaves both names empty; Path.Combine with an
// empty second part then returns just the template directory.
if (templateFilename.Length > 0)
{
return templateFilename;
}
templateFilename = GetTemplateDirectory(props);
templateFilename = System.IO.Path.Combine(templateFilename, defaultFilename);
return templateFilename;
}
/// <summary>
/// Looks the detail up again and checks that the resolved file exists. When it does not, a message
/// containing the path is shown and null is returned.
/// </summary>
private string GetTemplateFilename()
{
string templateFilename = GetFilenameToPrintForPage3(PsiDetailElement.Find(MainControl.TheViewRef.ViewMap.ViewFoil.BaseObjectList).PsiProps);
if (!File.Exists(templateFilename))
{
DialogResult dialogResult = MessageBox.Show(ResourceHelper.GetString(TF.L(23044)) + templateFilename + TF.L(1) + ResourceHelper.GetString(TF.L(19082)));
return null;
}
return templateFilename;
}
/// <summary>
/// Prepares gf the same way as PrintWithOptions but opens the designer. The four TF.L pieces are
/// concatenated and added as one single entry to ReadOnlyObjects.
/// </summary>
public void DesignTemplate()
{
string readOnlyObjectNames = TF.L(31312);
readOnlyObjectNames += TF.L(31319);
readOnlyObjectNames += TF.L(31330);
readOnlyObjectNames += TF.L(31339);
List<PsiThermItem> items = CreatePrintItems();
if (items.Count < 1)
{
MessageBox.Show(ResourceHelper.GetString(TF.L(21424)));
return;
}
// When the template file is missing, a message has already been shown and a null path goes on to
// Design.
string templateFilename = GetTemplateFilename();
gf.SetDataBinding(items, string.Empty);
gf.AutoMasterMode = LlAutoMasterMode.AsVariables;
gf.LicensingInfo = TF.L(31189);
gf.DesignerWorkspace.ReadOnlyObjects.Add(readOnlyObjectNames);
gf.Design(TF.L(9705), LlProject.List, templateFilename, false);
}
/// <summary>
/// The dialog edits props, and the three template filenames are copied back only when it returns
/// OK.
/// </summary>
public static void ChooseTemplates(PsiDetailProperties props)
{
PsiPrintoutChoseTemplate chooseTemplateDialog = new PsiPrintoutChoseTemplate(props);
if (chooseTemplateDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
{
props.PrintTemplateFilenamePsi = chooseTemplateDialog.PsiDetailProps.PrintTemplateFilenamePsi;
props.PrintTemplateFilenameL2DMat = chooseTemplateDialog.PsiDetailProps.PrintTemplateFilenameL2DMat;
props.PrintTemplateFilenamefRSI = chooseTemplateDialog.PsiDetailProps.PrintTemplateFilenamefRSI;
}
}
/// <summary>
/// Wraps the single detail of the main view in one DetailElementView entry and passes the detail's
/// own PsiProps as the print properties for all rows.
/// </summary>
private List<PsiThermItem> CreatePrintItems()
{
PsiDetailElement detail = PsiDetailElement.Find(MainControl.TheViewRef.ViewMap.ViewFoil.BaseObjectList);
List<PsiThermItem> items = CreatePrintItemsForEntries(new List<DetailElementView>() { new DetailElementView(detail, MainControl.TheViewRef) }, detail.PsiProps
            );
return items;

}internal static List<PsiThermItem>CreatePrintItemsForDetail(PsiDetailElement detail){try{
// CreatePrintItemsForDetail builds rows for a detail through its own foil, which must be a
// BView2D; otherwise, or on any exception, it returns an empty list.
BView2D view = detail.Foil as BView2D;
if (view==null)
{
return new List<PsiThermItem>();
}
List<PsiThermItem> items = PsiExportController.CreatePrintItemsForEntries(new List<DetailElementView>() { new DetailElementView(detail, view.View) }, detail.PsiProps
            );
return items;
}
catch
{
return new List<PsiThermItem>();
}
}public void P(){}public void T(){}
/// <summary>
/// One PsiThermItem is created per entry. printProps is shared by all items, while each entry's own
/// PsiProps supplies its five picture settings. An exception in any entry is logged and discards
/// every item built so far, returning an empty list.
/// </summary>
public static List<PsiThermItem>CreatePrintItemsForEntries(List<DetailElementView>entries,PsiDetailProperties printProps){List<PsiThermItem>items=new List<PsiThermItem>();try{
foreach (DetailElementView entry in entries)
{
PsiDetailProperties entryProps = entry.Element.PsiProps;
PsiThermItem item = new PsiThermItem(entry.Element, printProps, entry.View);
// Each picture is rendered from the detail that PsiDetailElement.Find locates in the entry view's
// foil, not directly from entry.Element.
item.PictureBoundary = PsiExportController.CreatePictureFromSettings(entryProps.PictureBoundary, entry.View);
item.PictureGradient = PsiExportController.CreatePictureFromSettings(entryProps.PictureGradient, entry.View);
item.PictureHatched = PsiExportController.CreatePictureFromSettings(entryProps.PictureHatched, entry.View);
item.PictureIsotherm = PsiExportController.CreatePictureFromSettings(entryProps.PictureIsotherm, entry.View);
item.PictureHeatFlow = PsiExportController.CreatePictureFromSettings(entryProps.PictureHeatFlow, entry.View);
items.Add(item);
}
return items;
}
catch (System.Exception ex)
{
Logging.Log(null, ex.StackTrace, LoggingType.Error);
return new List<PsiThermItem>();
}
}
/// <summary>
/// Flattens every representation list in the 2D view manager's ObjectV2DDictionary into one list;
/// the main view's ViewMan must be a ViewMan2D.
/// </summary>
private Brivelin.CyCore.V2D.V2DObjectList CollectV2DObjects() {

Brivelin.CyCore.V2D.V2DObjectList objects = new Brivelin.CyCore.V2D.V2DObjectList();

foreach (Brivelin.CyCore.Collections.BaseObjectV2DObjectListPair pair in(MainControl.TheViewRef.ViewMap.ViewMan as Brivelin.CyCore.ViewMan2D).ObjectV2DDictionary) {
objects.AddRange(pair.Value);
}
return objects;

}
/// <summary>
/// Renders the main view's representations into a 300 by 300 image, fitted into a box from -0.8 to
/// 0.8 in x and y at the main view's scale. The embedded TF.L(29628) bitmap is returned when there
/// are no objects, when rendering gives no Bitmap, or when anything throws. The name parameter is
/// not read.
/// </summary>
public System.Drawing.Bitmap CreateThumbnail(string name)
{
System.Drawing.Bitmap bitmap = null;
try
{
V2DObjectList objects = CollectV2DObjects();
if ((objects.Count > 0))
{
double extent = 0.8;
RenderSqueezer renderer = new RenderSqueezer(new BBox3(new Vector3((-extent), (-extent), 0), new Vector3(extent, extent, 0)), null);
ViewMan2D viewMan = (MainControl.TheViewRef.ViewMap.ViewMan as ViewMan2D);
renderer.ViewMan.Scale = viewMan.Scale;
renderer.AddV2DObjects(objects, false);
bitmap = (renderer.RenderThumbnail(300, 300)as System.Drawing.Bitmap);
}
if ((bitmap == null))
{
bitmap = new System.Drawing.Bitmap(typeof(PsiTherm), TF.L(29628));
}
return bitmap;
}
catch (System.Exception ex)
{
Logging.Log(null, ex.StackTrace, LoggingType.Error);
return new System.Drawing.Bitmap(typeof(PsiTherm), TF.L(29628));
}
}
/// <summary>
/// Renders one fixed picture type for the detail in the view's foil, and returns null when the foil
/// has no detail. The branches set visibility on the renderer and change draw flags on the live
/// detail.PsiProps. The clone taken first is copied back after rendering.
/// </summary>
public static System.Drawing.Bitmap CreatePicture(PrintoutPicture bitmapType,IView view){System.Drawing.Bitmap bitmap=null;try{
ViewMap2D viewMap = (view.ViewMap as ViewMap2D);
ViewMan2D viewMan = (view.ViewMap.ViewMan as ViewMan2D);
PsiDetailElement detail = PsiDetailElement.Find(viewMap.ViewFoil.BaseObjectList);
if (detail==null)
{
return null;
}
// The clone has to be taken before the switch changes any draw flag, because GetPictureBounds
// reads its border settings from it and CopyValuesFrom restores from it at the end.
PsiDetailProperties savedProps = (detail.PsiProps.Clone() as PsiDetailProperties);
PsiPrintBoxElement printBox = PsiPrintBoxElement.Find(detail.Foil);
BBox3 bounds = PsiExportController.GetPictureBounds(viewMan, detail, savedProps, printBox
            );

int pixelWidth, pixelHeight;
RenderSqueezer renderer;
PsiExportController.CreateRenderer(viewMap, viewMan, detail, printBox, bounds, out pixelWidth, out pixelHeight,
            out renderer
);

// This is the visibility of the renderer's own ViewMan; only PrintoutPicture.Measure reads the
// source viewMan's exclusions into it.
Brivelin.CyCore.Visibility visibility = renderer.ViewMan.ViewVisibilities;
switch (bitmapType) { 
case PrintoutPicture.Layout: 
// Each picture type starts from no visible types and adds only what it shows, except PrintoutPicture.Measure and the
// default case.
visibility.SetNoTypesVisible();
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.Boundarys.BoundaryElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementPoly));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperCrossSecElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementRect));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.UValueSectionElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.CyCore.Graphics2D.BaseLine));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.CyCore.Graphics2D.BaseArc));
detail.PsiProps.DrawSchematicRepresentation = true;
detail.PsiProps.DrawFillElements = true;
detail.PsiProps.DrawHeatSourceLetterings = true;
break; 
// The thermal mesh shows the super elements, colour and net elements without fill, at transparency
// factor 0.7, and hides the detail and U-value section elements.
case PrintoutPicture.ThermalMesh: 
visibility.SetNoTypesVisible();
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementPoly));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementRect));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperCrossSecElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiColorElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiNetElement));
// Every picture type that hides or keeps types explicitly shows HeatSourceElement only for fValue
// calculations and hides it for all other calculation types.
if (detail.PsiProps.CalcType == Brivelin.PlugIns.PsiTherm.Elements.ePsiThermTypeOfCalculation.fValue)
{visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
}
else
{visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
}
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement));
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.UValueSectionElement));
detail.PsiProps.DrawSchematicRepresentation = true;
detail.PsiProps.DrawFillElements = false;
detail.PsiProps.DrawFillTransparentFactor = 0.7;
detail.PsiProps.DrawHeatSourceLetterings = false;
break;
case PrintoutPicture.Measure: 
// PrintoutPicture.Measure starts from the current view's exclusions instead of hiding everything, then forces the
// detail's geometry and colouring types visible.
visibility.ExcludedBaseObjectTypes.Clear();
visibility.ExcludedBaseObjectTypes.AddRange(viewMan.ViewVisibilities.ExcludedBaseObjectTypes);
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementPoly));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementRect));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperCrossSecElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiColorElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.UValueSectionElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.Text.TemperatureLabel));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.ColorBar.ColorBarElement));
if (detail.PsiProps.CalcType == Brivelin.PlugIns.PsiTherm.Elements.ePsiThermTypeOfCalculation.fValue)
{visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
}
else
{visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
}
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement));
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.Boundarys.BoundaryElement));
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiIsoElement));
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiNetElement));
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiPrintBoxElement));
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowColorElement));
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowIsoElement));
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowArrowElement));
detail.PsiProps.DrawFillTransparentFactor = 0.7;
detail.PsiProps.DrawSchematicRepresentation = true;
detail.PsiProps.DrawFillElements = true;
detail.PsiProps.DrawHeatFlow = false;
detail.PsiProps.DrawHeatSourceLetterings = false;
break; 
case PrintoutPicture.PsiResults: 
visibility.SetNoTypesVisible();
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementPoly));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementRect));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperCrossSecElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiIsoElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.Text.TemperatureLabel));
if (detail.PsiProps.CalcType == Brivelin.PlugIns.PsiTherm.Elements.ePsiThermTypeOfCalculation.fValue)
{visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
}
else
{visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
}
// The colour element is added, at transparency 0.7, only when isotherms are not drawn coloured.
if (!detail.PsiProps.DrawIsoColored)
{
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiColorElement));
detail.PsiProps.DrawFillTransparentFactor = 0.7;
}
detail.PsiProps.DrawSchematicRepresentation = true;
detail.PsiProps.DrawFillElements = false;
detail.PsiProps.DrawHeatSourceLetterings = false;
break; 
case PrintoutPicture.HeatFlow: 
visibility.SetNoTypesVisible();
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementPoly));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementRect));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperCrossSecElement));
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowColorElement));
// Arrows and isotherms follow the detail's own DrawHeatFlowArrows and DrawIsotherms settings,
// while the colour bar is always shown.
if (detail.PsiProps.DrawHeatFlowArrows)
{
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowArrowElement));
}
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.ColorBar.ColorBarElement));
if (detail.PsiProps.DrawIsotherms)
{
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiIsoElement));
}
if (detail.PsiProps.CalcType == Brivelin.PlugIns.PsiTherm.Elements.ePsiThermTypeOfCalculation.fValue)
{visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
}
else
{visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
}
detail.PsiProps.DrawSchematicRepresentation = true;
detail.PsiProps.DrawFillElements = false;
detail.PsiProps.DrawHeatFlow = true;
detail.PsiProps.DrawHeatFlowTransparentFactor = 0.7;
detail.PsiProps.DrawHeatSourceLetterings = false;
break; 
// PrintoutPicture.Results and PrintoutPicture.None leave the renderer's visibility and the draw flags exactly as they were created.
case PrintoutPicture.Results: 
break; 
case PrintoutPicture.None: 
break; 
// Any enum value without its own case shows every type.
default: 
visibility.SetAllTypesVisible();
break; 
}
// Each base object in the view foil gets a representation in the renderer, whatever its type.
foreach (BaseObject baseObject in viewMap.ViewFoil.BaseObjectList)
{
renderer.ViewMap.ViewMan.InsertRepresentation(baseObject);
}
// The document is taken from the first foil object that has one, and stays null if none does. The
// text is the static gm, drawn in gray with alpha 150 at drawing priority 20, centred on the
// middle of the picture bounds.
if ((PsiTherm.ag < 1L))
{
Document document = null;
foreach (BaseObject candidate in viewMap.ViewFoil.BaseObjectList)
{
if ((candidate.Document != null))
{
document = candidate.Document;
break;
}
}
Vector3 origin = viewMap.DCtoWC(new System.Drawing.Point(0, 0));
// The pixel width is converted to world units through DCtoWC, divided by the view scale and
// reduced to 90 percent, and the height is one fifth of that width. For example, if the pixel
// width maps to 50 world units at scale 1, the text is 45 wide and 9 high.
double textWidth = (((viewMap.DCtoWC(new System.Drawing.Point(pixelWidth, pixelHeight)).x - origin.x) / viewMan.Scale) * 0.9);
double textHeight = (textWidth / 5);
Vector3 center = ((bounds.min + bounds.max) * 0.5);
TextProperties textProperties = new TextProperties(typeof(BText), 0);
textProperties.Text = gm;
textProperties.TextData.Color = System.Drawing.Color.FromArgb(150, System.Drawing.Color.Gray);
textProperties.TextData.HAlign = HAlignment.Center;
textProperties.TextData.VAlign = VAlignment.Center;
BText watermark = new BText(document, view, true, center, textProperties);
watermark.DrawingPriority = 20;
renderer.ViewMan.InsertText(watermark, center, textProperties, textHeight, textWidth, ((Brivelin.CyCore.V2D.V2DObjectBehaviorFlags)3));
}
// A null result, or one that is not a Bitmap, is replaced by the embedded TF.L(29628) bitmap
// before the saved properties are copied back.
bitmap = (renderer.RenderImage() as System.Drawing.Bitmap);
if ((bitmap == null))
{
bitmap = new System.Drawing.Bitmap(typeof(PsiTherm), TF.L(29628));
}
detail.PsiProps.CopyValuesFrom(savedProps);
return bitmap;
}
catch (System.Exception ex)
{
Logging.Log(null, ex.StackTrace, LoggingType.Error);
return new System.Drawing.Bitmap(typeof(PsiTherm), TF.L(29628));
}
}
/// <summary>
/// Like CreatePicture, but the picture type comes from pictureSettings.BitmapType and the visible
/// types come from the settings rather than a fixed list. Returns null when the view's foil has no
/// detail.
/// </summary>
public static System.Drawing.Bitmap CreatePictureFromSettings(PictureSettingProperties pictureSettings,IView view){PrintoutPicture bitmapType=(PrintoutPicture)pictureSettings.BitmapType;System.Drawing.Bitmap bitmap=null;try{
ViewMap2D viewMap = (view.ViewMap as ViewMap2D);
ViewMan2D viewMan = (view.ViewMap.ViewMan as ViewMan2D);
PsiDetailElement detail = PsiDetailElement.Find(viewMap.ViewFoil.BaseObjectList);
if (detail==null)
{
return null;
}
PsiDetailProperties savedProps = (detail.PsiProps.Clone() as PsiDetailProperties);
PsiPrintBoxElement printBox = PsiPrintBoxElement.Find(detail.Foil);
BBox3 bounds = PsiExportController.GetPictureBounds(viewMan, detail, savedProps, printBox
            );

int pixelWidth, pixelHeight;
RenderSqueezer renderer;
PsiExportController.CreateRenderer(viewMap, viewMan, detail, printBox, bounds, out pixelWidth, out pixelHeight,
            out renderer
);

Brivelin.CyCore.Visibility visibility = renderer.ViewMan.ViewVisibilities;
visibility.SetNoTypesVisible();
// Everything is hidden first. When ApplyVisiFromCurrentView is set, the exclusions are then
// replaced by a copy of the current view's exclusions before the settings are applied.
if (pictureSettings.ApplyVisiFromCurrentView)
{
visibility.ExcludedBaseObjectTypes.Clear();
visibility.ExcludedBaseObjectTypes.AddRange(viewMan.ViewVisibilities.ExcludedBaseObjectTypes);
}
// The settings helper receives savedProps, the unmodified clone, so visibility follows the
// detail's properties as they were before this call.
PsiDetailElement.SetVisibleObjectTypesByPictureSettingProperties(visibility, savedProps, pictureSettings
);

// These two types are forced after the settings helper has run, so they override it: cross
// sections are always shown and the print box is always hidden.
visibility.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperCrossSecElement));
visibility.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiPrintBoxElement));
// Layout and PsiResults keep the detail's own fill transparency, and every other type uses 0.7.
switch (bitmapType) { 
case PrintoutPicture.Layout: 
break; 
case PrintoutPicture.PsiResults: 
break; 
default: 
detail.PsiProps.DrawFillTransparentFactor = 0.7;
break; 
}
// Heat source elements are drawn only for the PrintoutPicture.Layout picture type. Every other type turns them off.
if (bitmapType!=PrintoutPicture.Layout)
{
detail.PsiProps.DrawHeatSourceElements = false;
}
// The display mode is applied after the flags above are set, and before the representations are
// inserted.
detail.PsiProps.SetDrawingElementsModus(pictureSettings.DisplayMode);
foreach (BaseObject baseObject in viewMap.ViewFoil.BaseObjectList)
{
renderer.ViewMap.ViewMan.InsertRepresentation(baseObject);
}
// Material index texts are added to the renderer for every super element in the foil. Each one's
// SuperProps.MaterialIndex is then set to -1.
foreach (BaseObject candidate in viewMap.ViewFoil.BaseObjectList)
{
ISuperElement superElement = (candidate as ISuperElement);
if ((superElement!=null))
{
SuperElementPoly.InsertMaterialIndexText(superElement, renderer.ViewMan);
superElement.SuperProps.MaterialIndex = -1;
}
}
// Draws the same gm text as CreatePicture, with the same sizing: 90 percent of the pixel width in
// world units divided by the scale, and one fifth of that as the height.
if ((PsiTherm.ag < 1L))
{
Document document = null;
foreach (BaseObject candidate in viewMap.ViewFoil.BaseObjectList)
{
if ((candidate.Document != null))
{
document = candidate.Document;
break;
}
}
Vector3 origin = viewMap.DCtoWC(new System.Drawing.Point(0, 0));
double textWidth = (((viewMap.DCtoWC(new System.Drawing.Point(pixelWidth, pixelHeight)).x - origin.x) / viewMan.Scale) * 0.9);
double textHeight = (textWidth / 5);
Vector3 center = ((bounds.min + bounds.max) * 0.5);
TextProperties textProperties = new TextProperties(typeof(BText), 0);
textProperties.Text = gm;
textProperties.TextData.Color = System.Drawing.Color.FromArgb(150, System.Drawing.Color.Gray);
textProperties.TextData.HAlign = HAlignment.Center;
textProperties.TextData.VAlign = VAlignment.Center;
BText watermark = new BText(document, view, true, center, textProperties);
watermark.DrawingPriority = 20;
renderer.ViewMan.InsertText(watermark, center, textProperties, textHeight, textWidth, ((Brivelin.CyCore.V2D.V2DObjectBehaviorFlags)3));
}
// Falls back to the embedded TF.L(29628) bitmap when rendering gives no Bitmap, then restores the
// detail's properties from the clone.
bitmap = (renderer.RenderImage() as System.Drawing.Bitmap);
if ((bitmap == null))
{
bitmap = new System.Drawing.Bitmap(typeof(PsiTherm), TF.L(29628));
}
detail.PsiProps.CopyValuesFrom(savedProps);
return bitmap;
}
catch (System.Exception ex)
{
Logging.Log(null, ex.StackTrace, LoggingType.Error);
return new System.Drawing.Bitmap(typeof(PsiTherm), TF.L(29628));
}
}
/// <summary>
/// The pixel size starts from PrintPixelWidth1 and PrintPixelHeight1, each at least 100. With a
/// print box, the longer side of the bounds keeps its pixel count and the shorter side is scaled
/// down by the ratio. Bounds 2 wide and 4 deep at 800 by 800 pixels give 400 by 800. Equal sides,
/// or no print box, leave the size unchanged.
/// </summary>
internal static void CreateRenderer(ViewMap2D viewMap,ViewMan2D viewMan,PsiDetailElement detail,PsiPrintBoxElement printBox,BBox3 bounds,out int pixelWidth,out int pixelHeight,out RenderSqueezer renderer){pixelWidth=Math.Max(100,detail.PsiProps.PrintPixelWidth1);pixelHeight=Math.Max(100,detail.PsiProps.PrintPixelHeight1);if (printBox!=null){if (bounds.Width< bounds.Depth){
double widthRatio = (bounds.Width / bounds.Depth);

pixelWidth = (int)(pixelWidth * widthRatio);}if (bounds.Width> bounds.Depth){
double heightRatio = (bounds.Depth / bounds.Width);

// The renderer maps the bounds onto the pixel rectangle for the view foil and takes the source
// view's scale.
pixelHeight = (int)(pixelHeight * heightRatio);}}renderer = new RenderSqueezer(bounds, new System.Drawing.Rectangle(0,0,pixelWidth,pixelHeight), viewMap.ViewFoil);renderer.ViewMan.Scale = viewMan.Scale;}internal static BBox3 GetPictureBounds(ViewMan2D viewMan,PsiDetailElement detail,PsiDetailProperties props,PsiPrintBoxElement printBox){BBox3 bounds=null;
// GetPictureBounds starts from the box of the first BoundContur polygon and widens it on all sides
// by PrintBorderTop, multiplied by the view scale when PrintDependedFromScale is set. For example,
// a contour from 0 to 10 by 0 to 5 with border 0.5 at scale 2 gives a border of 1 and bounds from
// -1 to 11 by -1 to 6, with z at 0.
BBox2 contourBox = detail.BoundContur[0].GetBBox();
double border = props.PrintBorderTop;
if (props.PrintDependedFromScale)
{border*=viewMan.Scale;}if (printBox!=null){
// With a print box, its polygon's box replaces the contour box when that polygon exists. The
// border becomes zero whenever a print box exists, even when its polygon is null.
Poly2 printBoxPoly = printBox.GetPoly2D();
if ((printBoxPoly!=null))
{
contourBox = printBoxPoly.GetBBox();
}
border = 0;
{
bounds = new BBox3(new Vector3((contourBox.min.x - border), (contourBox.min.y - border), 0), new Vector3((contourBox.max.x+border), (contourBox.max.y+border), 0));
}
}
else{
{
bounds = new BBox3(new Vector3((contourBox.min.x-border), (contourBox.min.y-border), 0), new Vector3((contourBox.max.x+border), (contourBox.max.y+border), 0));
}
}
return bounds;
}
}}
