/*
 * Builds printed calculation protocols for the active 3D detail with List & Label, and renders the
 * bitmaps those protocols show. The constructor picks the report language, fills the static
 * watermark strings, reads the site and planner data of the active detail, and hooks a per-page
 * handler that pushes those data into report variables. PrintProtocol and DesignProtocol both
 * collect one report item per detail that has views, resolve the template path and bind the items,
 * then print or open the designer. CreateViewIsotherm renders one view to an offscreen image for
 * each ProtocolCase, changing the detail and plot properties for the drawing and restoring them
 * from clones afterwards.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using combit.ListLabel23;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Text;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Collections;
using Brivelin.PlugIns.PsiTherm3D.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid;
using Brivelin.PlugIns.PsiTherm3D.Printout;
using Brivelin.PlugIns.PsiTherm3D.MathTools.VisibleSurfaceDetection;
using Brivelin.CyAEC;
using Brivelin.PlugIns.PsiTherm3D.Views;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Win32;

namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
  /// <summary>
  /// Selects which picture CreateViewIsotherm draws. Each member sets a different set of visible
  /// types and drawing options, and a value not listed here falls to the default branch, which
  /// shows all types.
  /// </summary>
  enum ProtocolCase
  {
    BuildingOverview = 8,
    SingleSlab = 7,
    JoinSlabWindow = 6,
    DesignScheme = 5,
    MaterialsAndBorderTypes = 4,
    Isotherms = 3,
    TemperatureField = 2,
    CalculationMesh = 1,
  }

  /// <summary>
  /// Site, planner and detail data are read once at construction, so the page handler uses the
  /// detail that was active then. PrintProtocol and DesignProtocol look up the active detail again
  /// on each call.
  /// </summary>
  class ProtocolControl
  {
    public PsiTherm3DMainCrtl PDRef;
    public ListLabel listLabel;

    private ProjectSiteAdressData _siteData = null;
    private ProjectPlannerAdressData _plannerData = null;
    private PsiDetail3DElement _detail = null;

    /// <summary>
    /// Logo flags and image handed to the report on every page; they keep their defaults unless the
    /// serial number check in the constructor sets them.
    /// </summary>
    private ImageDataMembers _imgData = new ImageDataMembers();

    /// <summary>
    /// Static and shared by all instances. Each constructor rebuilds it, and CreateViewIsotherm
    /// draws it as a watermark text when the licence state is below 1.
    /// </summary>
    public static string sStatisticResults = "";
    /// <summary>
    /// Built alongside sStatisticResults from the same kind of text pieces in a longer sequence,
    /// and also rebuilt by each constructor.
    /// </summary>
    public static string sStatisticResultsF = "";
    /// <summary>
    /// Report variable name under which the page handler registers the licence company text.
    /// </summary>
    private string _languageNameStrg = "Language";
    private string _licensCompanyStrg = "";

    public ProtocolControl(PsiTherm3DMainCrtl aView)
    {
      PDRef = aView;
      listLabel = aView.listLabel1;
      // The culture name is matched by substring, German first, then French; any other culture,
      // including an empty name, falls back to English.
      string languageName = System.Windows.Forms.Application.CurrentCulture.Name;
      if (languageName.IndexOf("de") >= 0)
      {
        listLabel.Language = LlLanguage.German;
      }
      else if (languageName.IndexOf("fr") >= 0)
      {
        listLabel.Language = LlLanguage.French;
      }
      else
      {
        listLabel.Language = LlLanguage.English;
      }

      this._licensCompanyStrg = Brivelin.CyCore.Application.Version.LicenceCompany;

      sStatisticResults = "";
      sStatisticResults += "TxtCreateWith";
      sStatisticResults += "_CompanyName";
      sStatisticResults += ", ";
      sStatisticResults += "_PluginName";

      sStatisticResultsF = "";
      sStatisticResultsF += "TxtCreateWith";
      sStatisticResultsF += "_PluginName";
      sStatisticResultsF += "_Demo";
      sStatisticResultsF += "_CompanyName";
      sStatisticResultsF += "_PK";
      sStatisticResultsF += "_PluginName";
      sStatisticResultsF += "_OfObject";
      sStatisticResultsF += "_PK";
      sStatisticResultsF += "_Street";
      sStatisticResultsF += "_CompanyName";
      sStatisticResultsF += "_City";

      // Removing the handler before adding it keeps this instance subscribed only once, even if it
      // was attached before. The removal only matches a handler bound to this same instance.
      this.listLabel.AutoDefineNewPage -= new AutoDefineNewPageHandler(LL_AutoDefineNewPageHandler2);
      this.listLabel.AutoDefineNewPage += new AutoDefineNewPageHandler(LL_AutoDefineNewPageHandler2);

      // Planungsdaten holen1
      _detail = PsiTherm3D.GetActivePsiDetail3DElement();
      // With no active detail, site and planner data stay null; the page handler then throws on
      // its first access, and its catch logs the error and shows the standard error box.
      if (_detail != null)
      {
        _siteData = _detail.Document.DataObjects.GetTypedObject(typeof(ProjectSiteAdressData)) as ProjectSiteAdressData;
        _plannerData = _detail.Document.DataObjects.GetTypedObject(typeof(ProjectPlannerAdressData)) as ProjectPlannerAdressData;
      }

      // Logo der Sonderversion laden
      if (PsiTherm3D.ProductSerialNumber != null)
      {
        // Only serial numbers containing this text set the planner logo flag; for all others both
        // logo flags stay false and PlannerLogo stays unset.
        if (PsiTherm3D.ProductSerialNumber.IndexOf("SQF-FLE") >= 0) // Sonderproduktion
        {
          _imgData.HasPlannerLogo = true;

          // Planungsbild laden
          try
          {
            // Loads the logo from a resource embedded next to the PsiTherm3D type. A missing
            // resource throws, which clears the image flag but leaves HasPlannerLogo true, so the
            // report can tell that a logo was expected but no image is available.
            _imgData.PlannerLogo = new Bitmap(typeof(PsiTherm3D), "PTherm_PlannerLargeLogo.gif");
            _imgData.HasPlannerLogoImage = (_imgData.PlannerLogo != null);
          }
          catch (Exception ex)
          {
            _imgData.HasPlannerLogoImage = false;
            Logging.Log(this, ex.StackTrace, LoggingType.Error);
          }
        }
      }
    }

    /// <summary>
    /// Runs each time List &amp; Label defines a new page and pushes the cached site, planner, logo
    /// and page-numbering values as report variables. A failure at any Add, for example because
    /// site data is null, skips the remaining variables, logs the stack trace and shows a standard
    /// error box.
    /// </summary>
    private void LL_AutoDefineNewPageHandler2(object sender, AutoDefineNewPageEventArgs e)
    {
      try
      {
        this.listLabel.Variables.Add("VarSiteTitle", this._siteData.Title);
        this.listLabel.Variables.Add("VarSiteName", this._siteData.Name);
        this.listLabel.Variables.Add("VarSiteStreet1", this._siteData.Street1);
        this.listLabel.Variables.Add("VarSiteStreet2", this._siteData.Street2);
        this.listLabel.Variables.Add("VarSiteTown", this._siteData.Town);
        this.listLabel.Variables.Add("VarSiteRemarks", this._siteData.Remarks);

        #region Student
        if (Brivelin.CyCore.Application.Version.Student)
        {
          // Student licences print the licence company as the office line instead of the planner
          // data.
          this.listLabel.Variables.Add("VarPlannerOfficeLine", Brivelin.CyCore.Application.Version.LicenceCompany);
        }
        else
        {
          // A fixed office line is used only when it is longer than one character; a null, empty
          // or one-character value falls through to the planner's own office line.
          if (SevLockHelper.FixOfficeLine != null &&
              SevLockHelper.FixOfficeLine.Length > 1)
          {
            this.listLabel.Variables.Add("VarPlannerOfficeLine", SevLockHelper.FixOfficeLine);
          }
          else
            this.listLabel.Variables.Add("VarPlannerOfficeLine", this._plannerData.OfficeLine);
        }
        #endregion Student

        this.listLabel.Variables.Add("VarPlannerRegion", PsiTherm3D.BoundaryTypeTable4108.region);
        this.listLabel.Variables.Add("VarPlannerHasLogo", this._imgData.HasPlannerLogo);
        this.listLabel.Variables.Add("VarPlannerHasICCLogo", this._imgData.HasPlannerLogoImage);
        this.listLabel.Variables.Add("VarPlannerICCLogo", this._imgData.PlannerLogo);
        // Start number and page unit come from the detail captured at construction. These are the
        // values PrintProtocol writes back from the dialog, provided the same detail is still
        // active.
        this.listLabel.Variables.Add("VarProtocolStartNumber", this._detail.DetailProps.PrintStartNumber);
        this.listLabel.Variables.Add("VarProtocolPageUnit", this._detail.DetailProps.PrintPageUnitText);
        this.listLabel.Variables.Add(this._languageNameStrg, this._licensCompanyStrg);
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
        DialogResult dlgresult = MessageBox.Show(ResourceHelper.GetString("TxtStandardError"));
      }
    }

    /// <summary>
    /// Builds the template path from the first default List &amp; Label directory, then a culture
    /// subfolder for every culture except "en-US", then the template file. Example: culture "de-DE"
    /// with an f-value calculation gives base\de-DE\CIV CALC Sheet.lsp, and "en-US" with any other
    /// calculation type gives base\PSI CALC Sheet.lsp. When the file does not exist, a message
    /// names the path and null is returned.
    /// </summary>
    private string GetPathToLLFile()
    {
      string language = IOManager.IORegistry[CyFileType.LlFile].DefaultPaths[0].Path;
      PsiDetail3DElement detail = PsiTherm3D.GetActivePsiDetail3DElement();
      string templateName = "PSI CALC Sheet.lsp";
      if (detail.DetailProps.CalcType == ePsiTherm3DTypeOfCalculation.fValue)
      {
        templateName = "CIV CALC Sheet.lsp";
      }
      string region = System.Windows.Forms.Application.CurrentCulture.Name;
      if (region != "en-US")
      {
        language = System.IO.Path.Combine(language, region);
      }
      language = System.IO.Path.Combine(language, templateName);
      if (!File.Exists(language))
      {
        DialogResult dlgResult = MessageBox.Show(ResourceHelper.GetString("TxtNoListLabDefinitionFile") + language + "\n" + ResourceHelper.GetString("TxtAutoProtocolDisabled"));
        return null;
      }
      return language;
    }

    /// <summary>
    /// Requires an active detail and offers to calculate when the detail has no views yet. It then
    /// lets the user confirm the print options in a dialog, prints the bound items with the
    /// template, and finally checks the results for printout statistics. Any exception is logged
    /// and shown as the standard error.
    /// </summary>
    public void PrintProtocol()
    {
      try
      {
        PsiDetail3DElement detail = PsiTherm3D.GetActivePsiDetail3DElement();
        if (detail == null)
        {
          DialogResult dlgResult2 = MessageBox.Show(ResourceHelper.GetString("TxtNoProtDetailSelected"));
          return;
        }
        // A detail without views yields no report item. Answering No here lets the method
        // continue, but GetListLabelItems then returns an empty list and the "no detail selected"
        // message ends printing.
        if (detail.GetChildViews().Count < 1)
        {
          if (MessageBox.Show(ResourceHelper.GetString("MsgDoYouShowView"), ResourceHelper.GetString("HintHeadlineInfo"),
                              MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
          {
            ViewControlHelper.CalculateAndShowTView(detail.GetViewContainer());

            // After a calculation that produced views the user is asked once more, and any answer
            // other than Yes cancels printing.
            if (detail.GetChildViews().Count > 0)
            {
              if (MessageBox.Show(ResourceHelper.GetString("MsgDoYouPrintIsotherms"), ResourceHelper.GetString("HintHeadlineInfo"),
                                  MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) != DialogResult.Yes)
                return;
            }
          }
        }

        PsiPrintoutDlg3D dlg = new PsiPrintoutDlg3D();

        // Einstellungen kommen von der PsiDetailProperty an den dialog
        dlg.PrintWithDataSheet = detail.DetailProps.PrintWithDataSheet;
        // The dialog starts from the print settings stored on the detail.
        dlg.PrintWithInputData = detail.DetailProps.PrintWithInputData;
        dlg.PrintWithCalcProtocol = detail.DetailProps.PrintWithCalcProtocol;
        dlg.PrintStartNumber = detail.DetailProps.PrintStartNumber;
        dlg.PrintPageUnitText = detail.DetailProps.PrintPageUnitText;
        DialogResult dlgResult = dlg.ShowDialog();
        // Cancelling leaves the stored settings untouched; they are written back only when the
        // user chooses to print.
        if (!dlg.ContinueToPrint)
        {
          dlg.Dispose();
          return;
        }

        detail.DetailProps.PrintWithDataSheet = dlg.PrintWithDataSheet;
        detail.DetailProps.PrintWithInputData = dlg.PrintWithInputData;
        detail.DetailProps.PrintWithCalcProtocol = dlg.PrintWithCalcProtocol;
        detail.DetailProps.PrintStartNumber = dlg.PrintStartNumber;
        detail.DetailProps.PrintPageUnitText = dlg.PrintPageUnitText;
        dlg.Dispose();

        // Parameter holen
        List<PsiTherm3DItem> items = GetListLabelItems();
        // An empty list here means no detail with views was found, or item creation failed and was
        // logged.
        if (items.Count < 1)
        {
          DialogResult dlgResult2 = MessageBox.Show(ResourceHelper.GetString("TxtNoProtDetailSelected"));
          return;
        }

        //code, um den Dateinamen zu ermitteln, der Path und Namen dieser Datei bestimmt
        string fileName = GetPathToLLFile();

        //dataSource
        this.listLabel.SetDataBinding(items, string.Empty);

        // Für Lizenzversionen:
        listLabel.AutoMasterMode = LlAutoMasterMode.AsVariables;
        listLabel.LicensingInfo = "<LISTLABEL_LICENSING_INFO>";
        listLabel.AutoProjectFile = fileName;
        // Printing uses the template path resolved above with the items bound just before as data
        // source.
        listLabel.Print(LlProject.List, fileName, false);

        // nach dem Ausdruck die Ergebnisse / Statistik vergleichen und ausgeben
        detail.ResultsPsiCalc.CheckResultsForPrintoutStatistics();
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
        DialogResult dlgResult = MessageBox.Show(ResourceHelper.GetString("TxtStandardError"));
      }
    }

    /// <summary>
    /// Opens the List &amp; Label designer on the same template and data as PrintProtocol, so the
    /// template can be edited against real fields. Unlike PrintProtocol it has no exception
    /// handler, so failures reach the caller.
    /// </summary>
    public void DesignProtocol()
    {
      // Fixed markup text that is added to the designer workspace's read-only objects before the
      // designer opens.
      string gray = "<FONT style=\"BACKGROUND-COLOR:#dfdfdf\">";
      gray += "<_FI215,\"Arial,Bold,13,G8\" _I0 \"W\">";
      gray += "<_FI215,\"Arial,Bold,13,G8\" _I1 \"347892374892374\">";
      gray += "<_FI215,\"Arial,Bold,13,G8\" _I2 \"99F\">";

      // Parameter holen
      List<PsiTherm3DItem> items = GetListLabelItems();
      if (items.Count < 1)
      {
        MessageBox.Show(ResourceHelper.GetString("TxtNoProtDetailSelected"));
        return;
      }

      //code, um den Dateinamen zu ermitteln, der Path und Namen dieser Datei bestimmt
      string fileName = GetPathToLLFile();

      //dataSource
      this.listLabel.SetDataBinding(items, string.Empty);

      this.listLabel.AutoMasterMode = LlAutoMasterMode.AsVariables;
      this.listLabel.LicensingInfo = "<LISTLABEL_LICENSING_INFO>";
      this.listLabel.DesignerWorkspace.ReadOnlyObjects.Add(gray);
      this.listLabel.Design("MsgStandardProtocol", LlProject.List, fileName, false);
    }

    /// <summary>
    /// Wraps the active detail together with the main control's view into a one-entry list. Any
    /// exception, for example when no detail is active, returns an empty list, which both callers
    /// report as "no detail selected".
    /// </summary>
    private List<PsiTherm3DItem> GetListLabelItems()
    {
      try
      {
        PsiDetail3DElement detail = PsiTherm3D.GetActivePsiDetail3DElement();

        List<A.DetailViewItem> projList = new List<A.DetailViewItem>();
        projList.Add(new A.DetailViewItem(detail, this.PDRef.TheViewRef));

        return GetLLItemsFromSelectedViews(projList, detail.DetailProps);
      }
      catch
      {
        return new List<PsiTherm3DItem>();
      }
    }

    public void UpdateProtocol()
    {
    }

    public void ResetProtocol()
    {
    }

    /// <summary>
    /// Creates one PsiTherm3DItem for each entry whose detail has at least one child view, handing
    /// it all of those views and the given properties. Entries without views are skipped, so the
    /// result can be shorter than the input or empty. On an exception the partial list is dropped
    /// and an empty list is returned.
    /// </summary>
    public List<PsiTherm3DItem> GetLLItemsFromSelectedViews(List<A.DetailViewItem> someProjections, PsiDetail3DProperties someDetailProps)
    {
      List<PsiTherm3DItem> items = new List<PsiTherm3DItem>();
      try
      {
        foreach (A.DetailViewItem projectionLoop in someProjections)
        {
          List<BView2D> childViews = projectionLoop.Detail.GetChildViews();
          if (childViews.Count > 0)
          {
            PsiTherm3DItem item = new PsiTherm3DItem(projectionLoop.Detail, someDetailProps, childViews);
            items.Add(item);
          }
        }
        return items;
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
        return new List<PsiTherm3DItem>();
      }
    }

    /// <summary>
    /// Flattens the value lists of every entry in the 2D view manager's object dictionary into one
    /// list, in dictionary enumeration order.
    /// </summary>
    private V2DObjectList GetAllV2DObjects()
    {
      V2DObjectList result = new V2DObjectList();
      ViewMan2D viewMan = this.PDRef.TheViewRef.ViewMap.ViewMan as ViewMan2D;
      foreach (BaseObjectV2DObjectListPair pairLoop in viewMan.ObjectV2DDictionary)
      {
        result.AddRange(pairLoop.Value);
      }
      return result;
    }

    #region Bitmaps generieren

    /// <summary>
    /// Setzt try catch um createbitmap
    /// </summary>
    public Bitmap CreateBitmap(string bitmapName)
    {
      // Loads the embedded image Resources.ReportNoTempField.png. On failure it logs and tries the
      // same resource once more, and an exception from that second attempt reaches the caller.
      Bitmap myBitmap = null;

      try
      {
        if (myBitmap == null)
          myBitmap = new Bitmap(typeof(PsiTherm3D), "Resources.ReportNoTempField.png");
        return myBitmap;
      }
      catch (Exception ex)
      {
        Logging.Log(null, ex.StackTrace, LoggingType.Error);
        return new Bitmap(typeof(PsiTherm3D), "Resources.ReportNoTempField.png");
      }
    }

    /// <summary>
    /// Passes no extra data, so the BuildingOverview and CalculationMesh cases add no extra
    /// geometry.
    /// </summary>
    public static Bitmap CreateViewIsotherm(ProtocolCase eStyle, IView aView)
    {
      return CreateViewIsotherm(eStyle, aView, null);
    }

    /// <summary>
    /// Renders one view of the active detail into a bitmap for the protocol. It clones the detail
    /// and plot properties, sizes an offscreen view from the print box or the detail bounds, and
    /// sets visible types and drawing options per eStyle. It then inserts the representations, adds
    /// a watermark for licence states below 1, creates the image and copies the cloned values back.
    /// It returns null without an active detail, and on an exception it logs and returns the
    /// placeholder image.
    /// </summary>
    public static Bitmap CreateViewIsotherm(ProtocolCase eStyle, IView aView, object data)
    {
      Bitmap result = null;

      try
      {
        ViewMap2D currentViewMap2D = aView.ViewMap as ViewMap2D;
        ViewMan2D currentViewMan2D = aView.ViewMap.ViewMan as ViewMan2D;
        PsiDetail3DElement currentDetail = PsiTherm3D.GetActivePsiDetail3DElement();
        if (currentDetail == null)
          return null;

        // This clone is the restore point. The switch below changes the live DetailProps, and
        // CopyValuesFrom at the end puts these values back, so any new property change made here
        // must also be covered by this clone.
        PsiDetail3DProperties tempPsiDetail3DProps = (currentDetail.DetailProps.Clone() as PsiDetail3DProperties);
        
        Plot2DProperties tempPlot2DProps = null;
        // Without a plot element in the view foil, a fresh property set is kept as the restore
        // value and the restore step below is skipped.
        Plot2DElement plot2DElement = Plot2DElement.GetPlotData2DFromList(currentViewMap2D.ViewFoil.BaseObjectList);
        if (plot2DElement != null)
        {
          tempPlot2DProps = (plot2DElement.Plot2DProps.Clone() as Plot2DProperties);
        }
        else
          tempPlot2DProps = new Plot2DProperties(typeof (Plot2DElement), 0);

        PsiPrintBoxElement printBoxElement = PsiPrintBoxElement.Find(aView.ViewMap.ViewFoil as BFoil);
        // This box is the world extent the offscreen view covers; bBox3 is reassigned later for
        // placing the watermark.
        BBox3 bBox3 = GetSizeInfoForPrintBoxOfProtocol(currentViewMan2D, currentDetail, tempPsiDetail3DProps, printBoxElement);
        int protoTypeWidth;
        int protoTypeHeight;
        A.OffscreenView2D protoTypeView;
        GetSizeInfoForPixAndSizeViewOfProtocolType(currentViewMap2D, currentViewMan2D, currentDetail, printBoxElement, bBox3, out protoTypeWidth, out protoTypeHeight, out protoTypeView);

        // This is the visibility of the offscreen view; the on-screen view's visibility is only
        // read in the JoinSlabWindow case.
        Visibility viewVis = protoTypeView.ViewMan.ViewVisibilities;
        switch (eStyle)
        {
          // Mesh and overview show only super elements and the plot, and draw the detail's
          // elements as outlines.
          case ProtocolCase.CalculationMesh:
            protoTypeView.IsothermsVisible = false;
            viewVis.SetNoTypesVisible();
            viewVis.SetBaseObjectTypeVisible(typeof(SuperBarElement));
            viewVis.SetBaseObjectTypeVisible(typeof(SuperSlabElement));
            viewVis.SetBaseObjectTypeVisible(typeof(Plot2DElement));
            currentDetail.DetailProps.RepMode = eDrawingElementRepresentationMode.onlyOutline;
            break;

          case ProtocolCase.BuildingOverview:
            protoTypeView.IsothermsVisible = false;
            viewVis.SetNoTypesVisible();
            viewVis.SetBaseObjectTypeVisible(typeof(SuperBarElement));
            viewVis.SetBaseObjectTypeVisible(typeof(SuperSlabElement));
            viewVis.SetBaseObjectTypeVisible(typeof(Plot2DElement));
            currentDetail.DetailProps.RepMode = eDrawingElementRepresentationMode.onlyOutline;
            break;

          // Starts from the on-screen view's exclusion list instead of hiding everything. It then
          // forces super elements visible and hides the wall, label, detail, boundary, isotherm,
          // net and print box types.
          case ProtocolCase.JoinSlabWindow:
            // Show all object types to get all windows
            viewVis.ExcludedBaseObjectTypes.Clear();
            viewVis.ExcludedBaseObjectTypes.AddRange(currentViewMan2D.ViewVisibilities.ExcludedBaseObjectTypes);
            // Show windows
            viewVis.SetBaseObjectTypeVisible(typeof(SuperBarElement));
            viewVis.SetBaseObjectTypeVisible(typeof(SuperSlabElement));
            // Hide all wall types
            viewVis.SetBaseObjectTypeInvisible(typeof(PsiColorElement));
            viewVis.SetBaseObjectTypeInvisible(typeof(TemperatureLabel));
            viewVis.SetBaseObjectTypeInvisible(typeof(PsiDetail3DElement));
            viewVis.SetBaseObjectTypeInvisible(typeof(BoundarySlabElement));
            viewVis.SetBaseObjectTypeInvisible(typeof(PsiIsoElement));
            viewVis.SetBaseObjectTypeInvisible(typeof(PsiNetElement));
            viewVis.SetBaseObjectTypeInvisible(typeof(PsiPrintBoxElement));
            // Section view symbols follow the plot's own setting.
            if (plot2DElement.Plot2DProps.DrawSectionViewSymbols == true)
              viewVis.SetBaseObjectTypeVisible(typeof(SectionViewElement3D));
            else
              viewVis.SetBaseObjectTypeInvisible(typeof(SectionViewElement3D));

            currentDetail.DetailProps.DrawSchematicRepresentation = true;
            currentDetail.DetailProps.DrawFillElements = true;
            break;

          // Shows a fill with transparency factor 0.65 and FEM elements, with isotherms switched
          // off.
          case ProtocolCase.DesignScheme:
            viewVis.SetNoTypesVisible();
            viewVis.SetBaseObjectTypeVisible(typeof(SuperBarElement));
            viewVis.SetBaseObjectTypeVisible(typeof(SuperSlabElement));
            viewVis.SetBaseObjectTypeVisible(typeof(PsiColorElement));
            viewVis.SetBaseObjectTypeVisible(typeof(PsiNetElement));
            viewVis.SetBaseObjectTypeInvisible(typeof(PsiDetail3DElement));
            viewVis.SetBaseObjectTypeInvisible(typeof(PsiPrintBoxElement));
            plot2DElement.Plot2DProps.DrawIsotherms = false;
            plot2DElement.Plot2DProps.DrawFillColor = true;
            plot2DElement.Plot2DProps.DrawFEMElements = true;
            plot2DElement.Plot2DProps.DrawFillTransparentFactor = 0.65;
            currentDetail.DetailProps.SetDrawingElementsModus(1);
            break;

          case ProtocolCase.MaterialsAndBorderTypes:
            viewVis.SetNoTypesVisible();
            viewVis.SetBaseObjectTypeVisible(typeof(SuperBarElement));
            viewVis.SetBaseObjectTypeVisible(typeof(SuperSlabElement));
            viewVis.SetBaseObjectTypeVisible(typeof(PsiColorElement));
            viewVis.SetBaseObjectTypeVisible(typeof(TemperatureLabel));
            viewVis.SetBaseObjectTypeInvisible(typeof(PsiDetail3DElement));
            viewVis.SetBaseObjectTypeInvisible(typeof(PsiPrintBoxElement));
            plot2DElement.Plot2DProps.DrawFillColor = true;
            plot2DElement.Plot2DProps.DrawFillTransparentFactor = 0.65;
            currentDetail.DetailProps.SetDrawingElementsModus(1);
            break;

          // Shows isotherm elements and temperature labels with isotherms on, fill off, and the
          // detail drawn schematically.
          case ProtocolCase.Isotherms:
            viewVis.SetNoTypesVisible();
            viewVis.SetBaseObjectTypeVisible(typeof(SuperBarElement));
            viewVis.SetBaseObjectTypeVisible(typeof(SuperSlabElement));
            viewVis.SetBaseObjectTypeVisible(typeof(PsiIsoElement));
            viewVis.SetBaseObjectTypeVisible(typeof(TemperatureLabel));
            plot2DElement.Plot2DProps.DrawIsotherms = true;
            plot2DElement.Plot2DProps.DrawFillColor = false;
            currentDetail.DetailProps.DrawSchematicRepresentation = true;
            break;

          // Temperature field and single slab show only the super elements; all other drawing
          // options keep their current values.
          case ProtocolCase.TemperatureField:
            viewVis.SetNoTypesVisible();
            viewVis.SetBaseObjectTypeVisible(typeof(SuperBarElement));
            viewVis.SetBaseObjectTypeVisible(typeof(SuperSlabElement));
            break;

          case ProtocolCase.SingleSlab:
            viewVis.SetNoTypesVisible();
            viewVis.SetBaseObjectTypeVisible(typeof(SuperBarElement));
            viewVis.SetBaseObjectTypeVisible(typeof(SuperSlabElement));
            break;

          default:
            viewVis.SetAllTypesVisible();
            break;
        }

        switch (eStyle)
        {
          case ProtocolCase.BuildingOverview:
            // Zeichne für die zuvor nicht angezeigte Geometrie eine 2D-Outline
            LineProperties lineProps = new LineProperties();
            // Leerer Container für Slab-Geometrie
            List<ISuperElement3D> slabList = data as List<ISuperElement3D>;
            // data must be a List<ISuperElement3D>. Any other type, or null, skips the outline
            // geometry, and only the section map elements are inserted.
            if (plot2DElement != null && slabList != null)
            {
              SuperElement3DProperties superProps = null;
              // Liste aller Flächen der Slab-Geometrien
              Poly3ExList facesPolys = new Poly3ExList();
              foreach (ISuperElement3D itemSE3DLoop in slabList)
              {
                foreach (Solid fromSolidLoop in itemSE3DLoop.Solids)
                {
                  facesPolys.AddRange(fromSolidLoop.FacesPolys());
                }
                // The properties of the first slab element set the fill and line for the faces of
                // all slabs.
                if (superProps == null)
                  superProps = itemSE3DLoop.SuperProps;
              }

              #region Insert poly3d als v2d

              if (superProps != null)
              {
                FillProperties fillProperties = (superProps.FillProps.Clone() as FillProperties);
                Color fillColor = fillProperties.FillColor;
                // An alpha of 178 out of 255 makes the fill about 70 percent opaque while keeping
                // its color.
                fillProperties.FillColor = Color.FromArgb(178, fillColor.R, fillColor.G, fillColor.B);

                // linie etwas dicker zeichnen
                lineProps.Width += 0.2f;

                // Geometrische Berechnung auf dieser Ansicht
                Matrix4 transformMatrix = protoTypeView.ViewMan.Transform;
                // Faces are moved with the inverse for the visible-surface computation, and each
                // visible contour is moved back with the forward matrix before insertion, so both
                // matrices must come from the same view.
                Matrix4 transformMatrixInv = new Matrix4(transformMatrix.Inverse());
                // Sichtbarkeitsberechnung
                VisibleSurfaceDetectionCpp visibleSurface = new VisibleSurfaceDetectionCpp();
                // Füge kopien der Flächen hinzu
                foreach (Poly3Ex itemP3ELoop in facesPolys)
                {
                  // The transform is applied to the face polygons in the list built above.
                  itemP3ELoop.Transform(transformMatrixInv);
                  visibleSurface.AddFace(itemP3ELoop, null);
                }
                // Zeichne die sichtbaren Flächen
                foreach (VisibleSurface itemVSLoop in visibleSurface.Compute())
                {
                  itemVSLoop.Conturs.Transform(transformMatrix);
                  
                  protoTypeView.ViewMan.InsertPoly3Ex(
                    plot2DElement,
                    itemVSLoop.Conturs,
                    lineProps,
                    fillProperties,
                    V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.LockReset);
                }
              }

              #endregion Insert poly3d als v2d
            }

            FillPsiViewManWithSectionMapElements(
              currentViewMap2D,
              currentDetail,
              protoTypeView);

            break;

          case ProtocolCase.CalculationMesh:

            #region Zeichne BSICH-Modell als Poly3ex auf die ViewMan

            // data must be a PVAtoView3DData with ProjeView3DData set; otherwise no mesh face
            // group is drawn.
            PVAtoView3DData pvaData = data as PVAtoView3DData;
            if (plot2DElement != null && pvaData != null)
            {
              if (pvaData.ProjeView3DData != null)
              {
                // The plot element gets drawing priority 5 before the face group is inserted under
                // it.
                plot2DElement.DrawingPriority = 5;
                Color color = pvaData.ProjeView3DData.BoundColor;
                Color darkerColor = Color.FromArgb(178, color.R, color.G, color.B);
                V2DMeshFaceGroup faceGroup = new V2DMeshFaceGroup(
                  pvaData,
                  protoTypeView.ViewMan as ViewManSection,
                  darkerColor,
                  V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.LockReset);
                protoTypeView.ViewMan.InsertV2DObject(plot2DElement, faceGroup);
              }
            }

            #endregion Zeichne BSICH-Modell als Poly3ex auf die ViewMan

            FillPsiViewManWithSectionMapElements(
              currentViewMap2D,
              currentDetail,
              protoTypeView);

            break;

          default:
            // Every case ends by inserting the detail's children and the foil objects into the
            // offscreen view manager.
            FillPsiViewManWithSectionMapElements(
              currentViewMap2D,
              currentDetail,
              protoTypeView);

            break;
        }

        // Zoom all
        if (printBoxElement == null)
        {
          // The view is zoomed to fit everything only when there is no print box. With a print
          // box, the A.OffscreenView2D keeps the box extent given to it.
          protoTypeView.ViewMap.ShowAll();
        }

        //-----------------------------------------
        // Zeige "erstellt mit PsiTherm3D-TP"
        //-----------------------------------------        
        if (PsiTherm3D.LicenceState < 1)
        {
          // The document is taken from the first foil object that has one; if no object has one,
          // the watermark text is created with a null document.
          Document doc = null;
          foreach (BaseObject baseObject in currentViewMap2D.ViewFoil.BaseObjectList)
          {
            if (baseObject.Document != null)
            {
              doc = baseObject.Document;
              break;
            }
          }

          Vector3 minDC = currentViewMap2D.DCtoWC(new Point(0, 0));
          Vector3 maxDC = currentViewMap2D.DCtoWC(new Point(protoTypeWidth, protoTypeHeight));

          #region Text

          // The watermark is centered on the print box bounds if a print box exists, otherwise on
          // the detail bounds in the on-screen view.
          if (printBoxElement != null)
          {
            bBox3 = printBoxElement.GetPoly3D().GetBBox();
          }
          else
          {
            bBox3 = currentDetail.GetBBox(currentViewMan2D, false);
          }

          // Text size is the box diagonal divided by the view scale, times 0.9, and the fine size
          // is one fifth of that. Example: a diagonal of 10 at scale 50 gives 0.2, then 0.18 and
          // 0.036. A scale of 0.000001 or less keeps 0.1, which gives 0.09 and 0.018.
          double textSizeBy = 0.1d;
          if (currentViewMan2D.Scale > 0.000001)
          {
             textSizeBy = (bBox3.min.GetDistanceTo(bBox3.max))/currentViewMan2D.Scale;
          }

          textSizeBy *= 0.9d;
          double fineTextSize = textSizeBy / 5d;

          Vector3 backTextPos = (bBox3.min + bBox3.max) * 0.5;

          TextProperties tempProperties = new TextProperties(typeof(BText), 0);
          tempProperties.Text = ProtocolControl.sStatisticResults;
          tempProperties.TextData.Color = System.Drawing.Color.FromArgb(150, System.Drawing.Color.Gray);
          tempProperties.TextData.HAlign = HAlignment.Center;
          tempProperties.TextData.VAlign = VAlignment.Center;
          BText tempBText = new BText(doc, aView, true, backTextPos, tempProperties);
          // Priority 20 together with the 150-alpha gray puts a translucent text over the drawing.
          tempBText.DrawingPriority = 20;

          protoTypeView.ViewMan.InsertText(
            tempBText,
            backTextPos,
            tempProperties,
            fineTextSize,
            textSizeBy,
            V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.LockReset | V2DObjectBehaviorFlags.LockMove);

          #endregion Text
        }

        // CreateImage returns an object; when it is not a Bitmap, the placeholder image is used
        // instead and the restore below still runs.
        object drawType = protoTypeView.CreateImage();

        result = drawType as Bitmap;
        if (result == null)
        {
          result = new Bitmap(typeof(PsiTherm3D), "Resources.ReportNoTempField.png");
        }

        // Puts back the values saved at the start, undoing the per-style changes made to the live
        // properties.
        currentDetail.DetailProps.CopyValuesFrom(tempPsiDetail3DProps);
        if (plot2DElement != null)
        {
          plot2DElement.Plot2DProps.CopyValuesFrom(tempPlot2DProps);
        }

        return result;
      }
      catch (Exception ex)
      {
        Logging.Log(null, ex.StackTrace, LoggingType.Error);
        return new Bitmap(typeof(PsiTherm3D), "Resources.ReportNoTempField.png");
      }
    }

    /// <summary>
    /// Inserts the representation of every child of the detail, then of every object in the
    /// on-screen foil, into the offscreen view manager.
    /// </summary>
    private static void FillPsiViewManWithSectionMapElements(ViewMap2D aViewMap2D, PsiDetail3DElement aDetail, A.OffscreenView2D anOFog)
    {
      // Insert the PSI calc output profile to fill ViewMan 
      foreach (BaseObject baseObject in aDetail.Children)
      {
        anOFog.ViewMan.InsertRepresentation(baseObject);
      }
      foreach (BaseObject baseObject in aViewMap2D.ViewFoil.BaseObjectList)
      {
        anOFog.ViewMan.InsertRepresentation(baseObject);
      }
    }

    /// <summary>
    /// holt die Werte um die Größe und Höhe der Vorschau-Bitmap zu bestimmen
    /// </summary>
    internal static void GetSizeInfoForPixAndSizeViewOfProtocolType(ViewMap2D aViewMap2D, ViewMan2D aViewMan2D, PsiDetail3DElement aDetail, PsiPrintBoxElement aPrintBox, BBox3 aSize, out int anOverviewWidth, out int anOverviewHeight, out A.OffscreenView2D aFog)
    {
      // Pixel size comes from the print settings with a floor of 100. With a print box, the longer
      // side keeps its pixel count and the shorter one is scaled by the side ratio. Example:
      // 800x600 with box width 2 and depth 4 gives width 400 and height 600; width 4 and depth 2
      // gives 800x300; equal sides keep 800x600.
      anOverviewWidth = Math.Max(100, aDetail.DetailProps.PrintPixelWidth1);
      anOverviewHeight = Math.Max(100, aDetail.DetailProps.PrintPixelHeight1);

      if (aPrintBox != null)
      {
        if (aSize.Width < aSize.Depth)
        {
          double tempRatio = aSize.Width / aSize.Depth;
          anOverviewWidth = (int)(anOverviewWidth * tempRatio);
        }
        if (aSize.Width > aSize.Depth)
        {
          double tempRatio = aSize.Depth / aSize.Width;
          anOverviewHeight = (int)(anOverviewHeight * tempRatio);
        }
      }

      // Subviewobjekt
      aFog = new A.OffscreenView2D(
        aSize,
        new System.Drawing.Rectangle(0, 0, anOverviewWidth, anOverviewHeight),
        aViewMap2D.ViewFoil);
      // Copies the on-screen scale to the offscreen view manager.
      aFog.ViewMan.Scale = aViewMan2D.Scale;
    }

    /// <summary>
    /// holt die Werte um die Größe der Print-Box zu bestimmen
    /// </summary>
    internal static BBox3 GetSizeInfoForPrintBoxOfProtocol(ViewMan2D aViewMan, PsiDetail3DElement aDetail, PsiDetail3DProperties someDetailProps, PsiPrintBoxElement aPrintBox)
    {
      // Returns the print box's bounding box in the given view when a print box exists, and
      // otherwise the detail bounds from GetBBox called with true.
      BBox3 protoTypeSize = null;
      double margin = someDetailProps.PrintBorderTop;
      if (someDetailProps.PrintDependedFromScale == true)
        margin *= aViewMan.Scale;
      Vector3 offset = new Vector3(0, 0, 0);
      if (aPrintBox != null)
      {

        protoTypeSize = aPrintBox.GetPoly3D(aViewMan).GetBBox();
        protoTypeSize.min -= offset;
        protoTypeSize.max += offset;
      }
      else
      {
        protoTypeSize = aDetail.GetBBox(aViewMan, true);
        protoTypeSize.min -= offset;
        protoTypeSize.max += offset;
      }

      return protoTypeSize;
    }
    #endregion Bitmaps generieren
  }
}
