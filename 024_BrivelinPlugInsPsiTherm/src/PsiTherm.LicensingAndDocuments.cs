/*
 * Implements the plugin's licensing checks and its document hooks. L reads the host's plugin data
 * string, starts the lock with an init text and marks the application as demo or student. aom then
 * maps the lock's user info and sub-license result into the static ag and ah values, which Name,
 * CreateMainControl and OnDocumentWriting read back. IsLicensed, TrialDaysLeft and TrialExpired
 * each call L first, so the lock is prepared before they query it. The document handlers act on
 * the detail element of the shared static mainControl: after a save, psiTherm mode writes or
 * removes an XML export and module mode saves the selected elements as a symbol, while loading
 * re-adds standard elements and super-element links.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using System.Xml;

using A;
using Brivelin.CyAEC.Materials;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Licensing;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Win32;

using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.Pages;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.PlugIns.PsiTherm.Resources;

using CyApplication = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm
{
  public partial class PsiTherm : IPlugIn, ILicenseComponent, ILicenseComponentDialog, IPsiTherm
  {
    #region Licensing

    /// <summary>The edition (0 unlicensed, 3 to 5) and module level (-1 none, 4 to 6) aom sets from the dongle.</summary>
    internal static int ag;
    /// <summary>
    /// Starts at -1 so that until aom sets it, every ah &gt;= 4 or &gt;= 5 test in Name and
    /// OnDocumentWriting fails.
    /// </summary>
    internal static int ah = -1;

    /// <summary>The mesh size (elements) from which a detail is not solved: the protocol reports it and the mesh is cut to it.</summary>
    internal const int LIMIT_WARNING_FOR_VERY_LARGE_SYSTEMS = 1000000;

    /// <summary>
    /// Prepares the lock from the plugin data string. Viewers skip it, and when br is already set
    /// the call returns at once, so the properties below can call it first without repeating the
    /// setup.
    /// </summary>
    private void L()
    {
      if(CyCore.Application.Version.IsViewer)  return;
      if(br)  return;
      br = true;

      // The key is built from four TF.L pieces, the last one added twice, and is only searched for
      // in the data string.
      string dataKey = "";
      {
        dataKey += TF.L(6539);
        dataKey += TF.L(6542);
        dataKey += TF.L(6545);
        dataKey += TF.L(6545);
      }

      // Nothing below runs when the host has no data string for this plugin or the string lacks
      // dataKey; Demo and Student then keep their earlier values.
      ai = CyApplication.PlugInHost.GetPluginDataString(this);
      if(ai != null)
      {
        if(ai.IndexOf(dataKey) >= 0)
        {
          string hotKey = SevLockHelper.StrHot;
          string studentKey = SevLockHelper.KeyStudent;
          string demoKey = SevLockHelper.KeyDemo;
          string extendedKey = "";
          {
            extendedKey += TF.L(6548);
            extendedKey += TF.L(6551);
            extendedKey += TF.L(6554);
            extendedKey += TF.L(6557);
          }
          aj = dataKey;
          // The demo, student and extended markers are searched in the upper-cased string, while
          // dataKey was matched against ai as stored.
          string upperData = ai.ToUpper();
          bool isDemo = (upperData.IndexOf(demoKey) >= 0);
          bool isStudent = (upperData.IndexOf(studentKey) >= 0);
          bool isExtended = (upperData.IndexOf(extendedKey) >= 0);
          // hotValue is 246 by default and 247 only when the extended marker is present.
          int hotValue = 246;
          if(isExtended) hotValue = 247;

          // Each key and value pair is preceded by TF.L(1) and split by TF.L(6579); the booleans
          // enter as True or False through bool.ToString.
          string initText = SevLockHelper.KeyAppID + TF.L(6560);
          initText = initText + TF.L(1) + hotKey + TF.L(6579) + hotValue;
          initText = initText + TF.L(1) + studentKey + TF.L(6579) + isStudent;
          initText = initText + TF.L(1) + demoKey + TF.L(6579) + isDemo;
          initText = initText + TF.L(1) + SevLockHelper.KeyVersion + TF.L(6579) + System.Windows.Forms.Application.ProductVersion;
          // Demo is cleared before the lock starts, and only an InitSevlock result of 1 lets the
          // demo and student markers and the trial days take effect.
          CyApplication.Version.Demo = false;
          if(SevLockHelper.InitSevlock(initText) == 1)
          {
            if(isDemo) CyCore.Application.Version.Demo = true;
            if(isStudent) CyCore.Application.Version.Student = true;
            CyApplication.Version.TrialDaysLeft = SevLockHelper.TrialDaysLeft(TF.L(635));
          }
          // Whatever InitSevlock returned, a failed IsLicensed check with 14 and an empty licence
          // number forces demo mode.
          if(!SevLockHelper.IsLicensed(TF.L(635), 14, ""))
          {
            CyCore.Application.Version.Demo = true;
          }
        }
      }
    }

    private bool aoi()
    {
      return false;
    }

    /// <summary>
    /// Shows the resource string keyed by TF.L(7162); aom calls it when the lock start-up fails.
    /// </summary>
    private static void H()
    {
      MessageBox.Show(ResourceHelper.GetString(TF.L(7162)));
    }

    /// <summary>
    /// Demo and viewer builds return true at once and leave ag and ah unchanged. With startUp set,
    /// a negative StartUp result shows the message from H and returns false. Students get ag 5 and
    /// ah 4 without querying the lock.
    /// </summary>
    internal bool aom(bool startUp)
    {
      if(CyApplication.Version.IsDemo || CyApplication.Version.IsViewer)
      {
        return true;
      }
      if(startUp)
      {
        if(SevLockApi.StartUp(TF.L(635)) < 0)
        {
          H();
          return false;
        }
      }
      if(CyApplication.Version.Student)
      {
        ag = 5;
        ah = 4;
        return true;
      }
      // Resetting here means a failed check leaves ag 0 and ah -1 rather than values from an
      // earlier call.
      ag = 0;
      ah = -1;
      // aj takes SevLockHelper.LicenseSeller here, and Name later compares it with TF.L(6894).
      bool licensed = SevLockHelper.IsLicensed(TF.L(635), MB, CyApplication.Version.LicenceNumber);
      aj = SevLockHelper.LicenseSeller;
      long otherInfo = SevLockHelper.UserOtherInfoL;
      // The user info picks the edition: 16 gives 3, 17 gives 4, and 18 or 9999999 give 5. Any
      // other value switches to demo and returns true even when licensed is false.
      switch(otherInfo)
      {
        case 16:
          ag = 3;
          break;
        case 17:
          ag = 4;
          break;
        case 18:
          ag = 5;
          break;
        case 9999999:
          ag = 5;
          break;
        default:
          ag = 0;
          CyApplication.Version.Demo = true;
          return true;
      }
      // The module level is read only when the main check passed, and results other than 18, 20 or
      // 21 leave ah at -1. Example: user info 17 with sub-license result 20 gives ag 4 and ah 5.
      if(licensed)
      {
        switch(SevLockHelper.CheckUnderLic(TF.L(7197)))
        {
          case 18:
            ah = 4;
            break;
          case 20:
            ah = 5;
            break;
          case 21:
            ah = 6;
            break;
        }
      }
      return licensed;
    }

    /// <summary>
    /// A non-demo install with fewer than one trial day left counts as unlicensed before aom is
    /// asked; demo installs go straight to aom, which returns true for them.
    /// </summary>
    public bool IsLicensed
    {
      get
      {
        this.L();
        if(!CyApplication.Version.IsDemo)
        {
          if(SevLockHelper.TrialDaysLeft(TF.L(635)) < 1)
          {
            return false;
          }
        }
        return aom(false);
      }
    }

    /// <summary>
    /// Demo installs report the value that L stored in Version.TrialDaysLeft, while others query
    /// the lock on each read.
    /// </summary>
    public int TrialDaysLeft
    {
      get
      {
        this.L();
        if(CyApplication.Version.IsDemo)
        {
          return CyApplication.Version.TrialDaysLeft;
        }
        return SevLockHelper.TrialDaysLeft(TF.L(635));
      }
    }

    /// <summary>
    /// Demo and viewer builds never expire. Otherwise access is initialised with MB: a HasExpired
    /// result of 0 makes expiry the negation of aom, and any other result counts as expired.
    /// </summary>
    public bool TrialExpired
    {
      get
      {
        this.L();
        if(CyApplication.Version.IsDemo || CyApplication.Version.IsViewer)
        {
          return false;
        }
        SevLockHelper.InitializeAccess(TF.L(635), MB);
        if(SevLockApi.HasExpired() == 0)
        {
          return !aom(false);
        }
        return true;
      }
    }

    public bool ShowLicense
    {
      get { return true; }
    }

    /// <summary>
    /// Without a special edition name, demo and viewer builds are disabled; with one, only an
    /// unlicensed base module disables it.
    /// </summary>
    public bool DisabledLicense
    {
      get
      {
        if(CyApplication.Version.SpecialEditionName == null)
        {
          if(CyApplication.Version.IsDemo || CyApplication.Version.IsViewer)
          {
            return true;
          }
          return false;
        }
        if(!CyApplication.Version.BaseModulIsLicensed)
        {
          return true;
        }
        return false;
      }
    }

    public int ReadLicenseFile(string path)
    {
      return 1;
    }

    /// <summary>
    /// Access is initialised on every read before the error code is fetched and cast to int.
    /// </summary>
    public int LastErrorCode
    {
      get
      {
        SevLockHelper.InitializeAccess(TF.L(635), MB);
        return (int)SevLockApi.LastErrorCode();
      }
    }
    #endregion

    #region Plugin information
    public void Dispose()
    {
    }

    internal static ulong StateCounter
    {
      get { return bj; }
    }

    internal static Boundary4108Table Boundary4108Table
    {
      get { return boundary4108Table; }
    }

    public string Description
    {
      get { return AssemblyDescription; }
    }

    public string Author
    {
      get { return AssemblyCompany; }
    }

    /// <summary>
    /// Builds the display name by appending a suffix to r. Students get one of two suffixes,
    /// depending on whether aj equals TF.L(6894); otherwise ag picks the case, and for editions 4
    /// and 5 aj and then ah refine it.
    /// </summary>
    public string Name
    {
      get
      {
        string name = r;
        if(CyApplication.Version.Student)
        {
          if(aj == TF.L(6894))
          {
            name += TF.L(6903);
          }
          else
          {
            name += TF.L(6922);
          }
        }
        else
        {
          switch(ag)
          {
            case 1:
            case 3:
              name += TF.L(6947);
              break;
            case 2:
              name += TF.L(7062);
              break;
            case 4:
              if(aj == TF.L(6894))
              {
                name += TF.L(7081);
              }
              else if(ah < 4)
              {
                name += TF.L(7112);
              }
              else
              {
                name = name + TF.L(7055) + Strings.licProfModules;
              }
              break;
            case 5:
              if(aj == TF.L(6894))
              {
                name += TF.L(6974);
              }
              else if(ah < 4)
              {
                name += TF.L(6989);
              }
              else if(ah == 4)
              {
                name += TF.L(7024);
              }
              else if(ah == 5)
              {
                name = name + TF.L(7055) + Strings.licOwnModules;
              }
              else
              {
                name = name + TF.L(7055) + Strings.licAdminModules;
              }
              break;
            // ag 0, the value aom leaves for unlicensed or unknown editions, lands here.
            default:
              name += TF.L(7147);
              break;
          }
        }
        return name;
      }
    }

    public string SToday
    {
      get { return date; }
    }

    public string Version
    {
      get { return version; }
    }

    public string ApplicationID
    {
      get { return TF.L(635); }
    }
    #endregion

    #region Setting Default Project StartUp Modus
    /// <summary>
    /// Each assignment hides one toolbar or menu entry; an exception is logged with its stack
    /// trace, and the settings after the failing one are then not applied.
    /// </summary>
    private void HideStandardTools()
    {
      try
      {
        ToolBarSettings.StandardBar.grid = eToolBarSetting.Hide;
        ToolBarSettings.StandardBar.snap = eToolBarSetting.Hide;
        ToolBarSettings.StandardBar.showLineWidth = eToolBarSetting.Hide;
        ToolBarSettings.StandardBar.showGuides = eToolBarSetting.Hide;
        ToolBarSettings.WindowsBar.tabbedMDI = eToolBarSetting.Hide;
        ToolBarSettings.WindowsBar.mdiLayoutCascade = eToolBarSetting.Hide;
        ToolBarSettings.WindowsBar.mdiLayoutHorizontalTile = eToolBarSetting.Hide;
        ToolBarSettings.WindowsBar.mdiLayoutVerticalTile = eToolBarSetting.Hide;
        ToolBarSettings.ModificationBar.deleteWizard = eToolBarSetting.Hide;
        ToolBarSettings.ModificationBar.selectWizard = eToolBarSetting.Hide;
        ToolBarSettings.ModificationBar.setting = eToolBarSetting.Hide;
        ToolBarSettings.MainMenu.OutputMenu.ReportsMenu.lists = eToolBarSetting.Hide;
      }
      catch(Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }

    /// <summary>
    /// Records startData in currentStartMode first, then builds the detail view from the event's
    /// document, foil and scale; on failure returnedData is set to null.
    /// </summary>
    private void StartDrawing(ProjectStartCategorieEventArgs args, PsiTherm.StartMode startData)
    {
      try
      {
        currentStartMode = startData;
        Document document = args.dataDoc as Document;
        BFoil foil = args.dataFoil as BFoil;
        double scale = args.scale;
        IView view;
        ViewMapGeo viewMap;
        this.CreatePsiDetailView(document, foil, scale, out view, out viewMap);
        // viewMap is an out value that may come back null, so ShowAll runs only when it is set.
        if(viewMap != null)
        {
          viewMap.ShowAll();
        }
        args.returnedData = view;
      }
      catch(Exception ex)
      {
        Logging.Log(this, TF.L(7226), ex, LoggingType.Error);
        args.returnedData = null;
      }
    }

    /// <summary>
    /// The default start uses psiTherm mode with no module calculation type.
    /// </summary>
    private void StartDrawing(ProjectStartCategorieEventArgs args)
    {
      this.StartDrawing(args, new PsiTherm.StartMode { Modus = ePsiThermModus.psiTherm, ModuleCalcTyp = ePsiThermModuleCalcType.none });
    }
    #endregion

    #region Views
    private void ShowHelp(IView view)
    {
      try
      {
        // Opens the help file named by TF.L(6582) with mainControl as parent; errors are logged,
        // not shown.
        Help.ShowHelp(mainControl, TF.L(6582));
      }
      catch(Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }

    private void EditMaterialDatabase(IView view)
    {
      try
      {
        // The dialog is modal over the MDI window, and the using block disposes it once it closes.
        using(EditMaterialDatabaseDialog dialog = new EditMaterialDatabaseDialog()) dialog.ShowDialog(CyApplication.MDIWindow);
      }
      catch(Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }
    #endregion

    #region PsiProps
    /// <summary>
    /// Any exception, including the one raised when mainControl is null, yields null instead.
    /// </summary>
    internal static PsiDetailElement GetMainControlElement()
    {
      try
      {
        return mainControl.GetElement();
      }
      catch
      {
        return null;
      }
    }

    /// <summary>
    /// Copies the current detail's properties into the stored defaults in two places: the config
    /// category through WriteDefaults, and the base properties registered for PsiDetailElement.
    /// Returns early when there is no control, detail or PsiProps, and writes nothing when the
    /// control has no defaults provider.
    /// </summary>
    internal static void SaveDetailDefaults(object sender, EventArgs e)
    {
      if(mainControl == null) return;
      PsiDetailElement detail = mainControl.GetElement();
      if(detail == null || detail.PsiProps == null) return;
      try
      {
        PsiDetailProperties props = detail.PsiProps;
        ICyDialogDefaultsProvider defaultsProvider = mainControl.PsiDetailProps;
        if(defaultsProvider != null)
        {
          PsiDetailPage page = new PsiDetailPage();
          page.SetDataReference(props);
          CyDialogDefaultsEventArgs args = new CyDialogDefaultsEventArgs(page);
          // The page is bound to props, so both the defaults event and the category name come from
          // the current values.
          string categoryName = page.Data.GetCategoryName(default(CyConfigCategoryType));
          args.ConfigCategory = GlobalConfig.Categories[categoryName, true];
          defaultsProvider.WriteDefaults(args);
          // Base defaults are looked up by element type, index 0 and property type; when none are
          // registered, only the config write happens.
          PsiDetailProperties defaultProps = (PsiDetailProperties)CyApplication.BaseProps.FindBaseProperties(typeof(PsiDetailElement), 0, typeof(PsiDetailProperties));
          if(defaultProps != null)
          {
            defaultProps.CopyValuesFrom(props);
          }
        }
      }
      catch(Exception ex)
      {
        Logging.Log(mainControl, ex.StackTrace, LoggingType.Error);
      }
    }

    /// <summary>
    /// Position number and description are written back only on OK, after which the control
    /// refreshes with UpdateDialogData(false); a cancel leaves props untouched.
    /// </summary>
    internal static void EditPositionLettering(PsiDetailProperties props)
    {
      using(PosNumDescriptionDialog dialog = new PosNumDescriptionDialog(props.GenePosNum, props.GenePosName1))
      if(dialog.ShowDialog() == DialogResult.OK)
      {
        props.GenePosNum = dialog.PositionNumber;
        props.GenePosName1 = dialog.Description;
        mainControl.UpdateDialogData(false);
      }
    }

    /// <summary>
    /// Runs before a document is written and acts only in module mode, where an empty module name
    /// and description are filled from the detail's position number and first position name.
    /// </summary>
    private void OnDocumentWriting(DocumentCancelEventArgs e)
    {
      try
      {
        PsiDetailElement detail = mainControl.GetElement();
        if(detail.PsiProps.Modus == ePsiThermModus.psiTherm_Module)
        {
          switch(detail.PsiProps.Modus)
          {
            case ePsiThermModus.psiTherm_Module:
            {
              PsiModuleElement module = detail.GetModuleElement();
              if(module != null)
              {
                PsiModuleProperties props = module.PsiModuleProperties;
                if(props == null)
                {
                  // A module without its properties gets a new set added, so the fields below can
                  // be filled.
                  props = new PsiModuleProperties(typeof(PsiModuleElement), 0);
                  module.Properties.Add(props);
                }

                if(string.IsNullOrEmpty(props.Name))
                {
                  props.Name = detail.PsiProps.GenePosNum;
                }
                if(string.IsNullOrEmpty(props.Description))
                {
                  props.Description = detail.PsiProps.GenePosName1;
                }
                // At module level 5 or 6 the module dialog is shown; below that the version is
                // cleared to an empty string.
                if(ah >= 5)
                {
                  module.ShowDialog();
                }
                else
                {
                  props.Version = "";
                }
              }
            }break;
          }
        }
      }
      catch(Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }
    #endregion

    #region DocChanging
    /// <summary>
    /// Runs after a document is written and branches on the detail's mode.
    /// </summary>
    private void OnDocumentWritten(DocumentEventArgs e)
    {
      try
      {
        PsiDetailElement detail = mainControl.GetElement();
        switch(detail.PsiProps.Modus)
        {
          #region PsiTherm + PsiMod
          case ePsiThermModus.psiTherm:
            {
              Document document = e.Document;

              // The export name is the document name with TF.L(6613) replaced by TF.L(6626); when
              // that text is absent, the name stays unchanged.
              string fileName = e.Document.DocumentFileName.Replace(TF.L(6613), TF.L(6626));
              // Only file names holding the marker after position 0 take part in the export. When
              // export is off (exportResultsOnSave false), an existing export file is deleted so no stale results
              // are left behind.
              if(fileName.IndexOf(TF.L(6635)) > 0)
              {
                if(exportResultsOnSave)
                {
                  WriteXmlExport(fileName, document);
                }
                else
                {
                  if(System.IO.File.Exists(fileName))
                  {
                    System.IO.File.Delete(fileName);
                  }
                }
              }
            }
            break;
          #endregion
          #region PsiTherm Mod
          case ePsiThermModus.psiTherm_Module:
            {
              // Boundary drawing is forced on and the drawing refreshed before the selection
              // below.
              if(!detail.PsiProps.DrawBoundary)
              {
                detail.PsiProps.DrawBoundary = true;
                PsiDetailElement.UpdateDrawing(null, detail.PsiProps);

              }

              ViewMan2D viewMan = CyApplication.ActiveViewMan as ViewMan2D;
              if(viewMan != null)
              {
                // These four types are made visible and the selection is cleared before the loop
                // picks objects.
                viewMan.ViewVisibilities.SetBaseObjectTypeVisible(typeof(PsiModuleElement));
                viewMan.ViewVisibilities.SetBaseObjectTypeVisible(typeof(SuperElementRect));
                viewMan.ViewVisibilities.SetBaseObjectTypeVisible(typeof(SuperElementPoly));
                viewMan.ViewVisibilities.SetBaseObjectTypeVisible(typeof(BoundaryElement));
                viewMan.ViewManDoc.SelectObjects(null, true);

                foreach(IBaseObject item in viewMan.ViewManDoc.DocumentGroup.BaseObjectList)
                {
                  if(item is BView2D)
                  {
                    BView2D view2D = item as BView2D;
                    if(view2D != null)
                    {
                      foreach(IBaseObject child in view2D.BaseObjectList)
                      {
                        IPsiThermElement psiElement = child as IPsiThermElement;
                        if(psiElement != null)
                        {
                          // Only PsiTherm elements outside the listed result and detail types are
                          // selected; children that do not implement IPsiThermElement are never
                          // selected.
                          if(!(psiElement is PsiIsoElement) && !(psiElement is PsiColorElement) && !(psiElement is PsiDetailElement) &&
                            !(psiElement is PsiNetElement) && !(psiElement is HeatFlowColorElement) && !(psiElement is HeatFlowIsoElement) && !(psiElement is HeatFlowArrowElement))
                          {
                            viewMan.ViewManDoc.SelectObject(child as BaseObject, false);
                          }
                        }
                      }
                    }
                  }
                }

                // The symbol name starts from the document name with TF.L(6613) replaced by
                // TF.L(6646). The parent folder is taken only when the path splits into more than
                // three parts; for example, C:\a\b\x gives four parts and folder b.
                string fileName = e.Document.DocumentFileName.Replace(TF.L(6613), TF.L(6646));
                string[] pathParts = fileName.Split(System.IO.Path.DirectorySeparatorChar);
                string folderName = string.Empty;
                if(pathParts.Length > 3)
                {
                  folderName = pathParts[pathParts.Length - 2];
                }
                string symbolFileName = System.IO.Path.GetFileName(fileName);
                // Only the document's file name is kept, and the target folder becomes the module
                // symbol path for the calculation type.
                fileName = PsiModuleSymbol.GetPath(detail.PsiProps.ModuleCalcType);
                if(folderName != string.Empty)
                {
                  // When the user answers Yes, the document's folder name becomes a subfolder of
                  // the symbol path.
                  if(MessageBox.Show(TF.L(6657) + folderName + TF.L(6706), TF.L(6747), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                  {
                    fileName = System.IO.Path.Combine(fileName, folderName);
                  }
                }
                // An empty symbol path skips saving. Otherwise the folder is created when missing,
                // and the symbol is saved only when the full name contains TF.L(6788) after
                // position 0.
                if(fileName != string.Empty)
                {
                  if(!System.IO.Directory.Exists(fileName))
                  {
                    System.IO.Directory.CreateDirectory(fileName);
                  }
                  fileName = System.IO.Path.Combine(fileName, symbolFileName);
                  if(fileName.IndexOf(TF.L(6788)) > 0)
                  {
                    viewMan.SaveSelectedObjectsAsSymbol(fileName, null);
                  }
                }
                // The selection is cleared again whether or not a symbol was saved.
                viewMan.ViewManDoc.SelectObjects(null, true);

              }
            }
            break;
          #endregion
        }
      }
      catch(Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }
    #endregion

    #region private
    /// <summary>
    /// Creates and appends the element even for null or empty text, but adds a text child only for
    /// non-empty text. Returns the new node so callers can nest further elements under it.
    /// </summary>
    private static XmlNode AppendElement(XmlDocument document, XmlNode parent, string elementName, string text)
    {
      XmlNode node = document.CreateElement(elementName);
      parent.AppendChild(node);
      if(text != null)
      {
        if(text.Length > 0)
        {
          System.Xml.XmlNode textNode = document.CreateTextNode(text);
          node.AppendChild(textNode);
        }
      }
      return node;
    }

    /// <summary>
    /// Switches the thread culture to TF.L(6801) so that the export formats numbers in that
    /// culture, and the finally block restores the caller's culture even when the export throws.
    /// Any error, including an invalid culture name, is logged and gives false.
    /// </summary>
    private static bool WriteXmlExport(string fileName, Document document)
    {
      try
      {
        CultureInfo culture = Thread.CurrentThread.CurrentCulture;
        try
        {
          Thread.CurrentThread.CurrentCulture = new CultureInfo(TF.L(6801), false);
          global::PsiMain.Printout.WriteXmlOutput exporter = new global::PsiMain.Printout.WriteXmlOutput(document);
          exporter.TransferToXmlFile(fileName);
          return true;
        }
        finally
        {
          Thread.CurrentThread.CurrentCulture = culture;
        }
      }
      catch(Exception ex)
      {
        Logging.Log(null, ex.StackTrace, LoggingType.Error);
        return false;
      }
    }

    private void OnActiveDocumentChanged(DocumentEventArgs e)
    {

    }
    #endregion

    #region PreProcTool
    /// <summary>
    /// For each 2D view holding a detail: standard elements are inserted when no PsiColorElement
    /// exists, every super element is linked to the detail, and with module symbols present the
    /// bound contour is recalculated and redrawn.
    /// </summary>
    private void OnDocumentLoaded(DocumentEventArgs e)
    {
      try
      {
        foreach(IBaseObject item in e.Document.DocumentGroup.BaseObjectList)
        {
          BView2D view2D = item as BView2D;
          if(view2D != null)
          {
            PsiDetailElement detail = PsiDetailElement.Find(view2D.BaseObjectList);
            if(detail != null)
            {
              PsiColorElement colorElement = null;
              foreach(IBaseObject child in view2D.BaseObjectList)
              {
                colorElement = child as PsiColorElement;
                if(colorElement != null) break;
              }
              if(colorElement == null)
              {
                InsertStandardElements(view2D.View, view2D.View.ViewMap as ViewMapGeo, detail, true);
              }
              foreach(IBaseObject child in view2D.BaseObjectList)
              {
                object element = child;
                if(element is ISuperElement)
                {
                  detail.AddReferenceToSuperelement(element as BaseObject);
                }
              }
              if(detail.GetModuleSymbols().Count > 0)
              {
                detail.CalcBoundContour(null);
                PsiDetailElement.UpdateDrawing(null, detail.PsiProps);
              }
            }
          }
        }
        // toolbarToolsAdded is reset only when the loop finishes without an exception.
        toolbarToolsAdded = false;
      }
      catch(Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }

    #endregion

    #region Private Methods
    /// <summary>
    /// Creates the shared control, hooks its two events to the static OnClicked and OnCommand
    /// handlers and registers it as a toolbox item. The catalog page is opened for ag values 0, 2,
    /// 4 and 5, as ag stands at this call; value 3 does not open it.
    /// </summary>
    private static void CreateMainControl()
    {
      string title = ResourceHelper.GetString(TF.L(771));
      Image icon = new Bitmap(typeof(PsiTherm), TF.L(6812));

      mainControl = new PsiThermMainCrtl();
      mainControl.OnChangeDrawingProperties += new PsiThermEvents.OnChangeDrawingPropertiesEventHandler(OnClicked);
      mainControl.OnChangeCalculateProperties += new PsiThermEvents.OnChangeCalculatePropertiesEventHandler(OnCommand);
      ToolboxItemData toolboxItem = new ToolboxItemData(mainControl, title, icon);
      CyApplication.MDIParent.AddToolboxItem(toolboxItem);

      long edition = ag;
      switch(edition)
      {
        case 0:
        case 2:
        case 4:
        case 5:
          CyApplication.MDIParent.ShowCatalogPage();
          break;
      }
    }
    #endregion

    /// <summary>
    /// Returns quietly when the control has no view or the view holds no detail; otherwise binds
    /// the detail's properties and the view to the control and activates its toolbox item.
    /// </summary>
    internal static void UpdateMainControl()
    {
      try
      {
        if(mainControl.TheViewRef == null) return;


        PsiDetailElement detail = PsiDetailElement.Find(mainControl.TheViewRef.ViewMap.ViewFoil.BaseObjectList);
        if(detail == null)
        {
          return;
        }

        mainControl.SetPsiDetailPropertiesReference(detail.PsiProps, mainControl.TheViewRef);
        CyApplication.MDIParent.ActivateToolboxItem(mainControl);
      }
      catch(Exception ex)
      {
        Logging.Log(null, TF.L(6851), ex, LoggingType.Error);
      }
    }

    /// <summary>
    /// The loop starts at index 1, so the first category tool keeps its state, and null entries are
    /// skipped.
    /// </summary>
    private void EnableCategoryTools(bool enable)
    {
      for(int index = 1; index < this.categoryToolsData.CategoryTools.Count; index++)
      {
        ToolsData tool = this.categoryToolsData.CategoryTools[index];
        if(tool != null)
        {
          CyApplication.MDIParent.CategoryEnableTool(tool.ToolID, enable);
        }
      }
    }

    /// <summary>
    /// Only the stack trace is logged; nothing is shown to the user.
    /// </summary>
    public static void ExceptionMessage(object sender, Exception ex, bool assert)
    {
      Logging.Log(sender, ex.StackTrace, LoggingType.Error);
    }
  }
}
