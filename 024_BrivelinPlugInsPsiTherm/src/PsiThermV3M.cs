/*
 * Event handlers for the PsiTherm plug-in, wired to host events for dialogs, views, toolbars,
 * documents, help and category tools. When a properties object asks for dialog pages, a matching
 * page is built, bound to it and hung under the parent node or the page container. When a view is
 * activated, a PSI detail view has its PsiDetailElement found or rebuilt and handed to
 * mainControl, and the plug-in's category tools are enabled; the field toolbarToolsAdded ensures
 * the plug-in's toolbar tools are activated in the main toolbar only once until EndNew or a
 * category clear resets it. The static setup handlers create drawing tools on the active foil and
 * push them onto the document's ToolStack.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend;
using Brivelin.PlugIns.PsiTherm.Elements.ColorBar;
using Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend;
using Brivelin.PlugIns.PsiTherm.Elements.Pages;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Elements.Tools;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.PlugIns.PsiTherm.Utils;
using Brivelin.PlugIns.PsiTherm.V2D;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm
{
    public partial class PsiTherm
    {
        #region Ereignissbehandlung für Ansichten

        /// <summary>
        /// FormLoading Event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void MyPsiTherm_AddDialogPages(object sender, AddDialogPagesEventArgs e)
        {
            // The whole page build is wrapped so that any exception is logged with its stack trace
            // only; pages already added before the failure stay in the dialog.
            try
            {
                #region Dialoge - Übersicht
                // Only one of these first three branches can run for a sender; the later checks
                // are separate ifs, so a sender that also matches one of them gets a further page.
                if (sender is Elements.SuperElements.Shape2DProperties)
                {
                    // Every branch follows the same recipe: bind the page to the sender with
                    // SetDataReference, give it a 16 pixel tree image and a 32 pixel list image
                    // from the same bitmap, set a localized caption, then attach it.
                    Shape2DProperties MyProps = sender as Shape2DProperties;
                    Shape2DPage MyPage = new Shape2DPage();

                    MyPage.SetDataReference(MyProps);
                    MyPage.TreeImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.geometryview_sta, 16);
                    MyPage.ListImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.geometryview_sta, 32);
                    MyPage.Text = ResourceHelper.GetString(Resources.Strings.strGeometrieSetting);

                    // With a parent node the page becomes a child in the page tree; without one it
                    // is added at the top level of the container.
                    if (e.ParentPageNode != null)
                    {
                        e.ParentPageNode.PageNodes.Add(MyPage);
                    }
                    else
                    {
                        CyPageNode MyPageNode = e.PageContainer.PageNodes.Add(MyPage);
                    }
                }
                else if (sender is Elements.SuperElements.HeatSourceProperties)
                {
                    Elements.SuperElements.HeatSourceProperties MyProps = sender as Elements.SuperElements.HeatSourceProperties;
                    Elements.Pages.HeatSourceElementPage MyPage = new Elements.Pages.HeatSourceElementPage();

                    MyPage.SetDataReference(MyProps);
                    MyPage.TreeImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.heatflow_sta, 16);
                    MyPage.ListImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.heatflow_sta, 32);
                    MyPage.Text = ResourceHelper.GetString(Resources.Strings.strHeatSource);

                    if (e.ParentPageNode != null)
                    {
                        e.ParentPageNode.PageNodes.Add(MyPage);
                    }
                    else
                    {
                        CyPageNode MyPageNode = e.PageContainer.PageNodes.Add(MyPage);
                    }
                }
                else if (sender is SuperElementBaseProperties)
                {
                    SuperElementBaseProperties MyProps = sender as SuperElementBaseProperties;
                    SuperElementPage MyPage = new SuperElementPage();

                    MyPage.SetDataReference(MyProps);
                    MyPage.TreeImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.deofaultparameters_sta, 16);
                    MyPage.ListImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.deofaultparameters_sta, 32);
                    MyPage.Text = ResourceHelper.GetString(Resources.Strings.strClassificationSuperElements);

                    if (e.ParentPageNode != null)
                    {
                        CyPageNode MyNode = e.ParentPageNode.PageNodes.Add(MyPage);
                    }
                    else
                    {
                        CyPageNode MyNode = e.PageContainer.PageNodes.Add(MyPage);
                    }
                }
                // Boundary properties get their own page with the boundary bitmap.
                if (sender is BoundaryPropertries)
                {
                    BoundaryPropertries MyProps = sender as BoundaryPropertries;
                    BoundaryElementPage MyPage = new BoundaryElementPage();

                    MyPage.SetDataReference(MyProps);
                    MyPage.TreeImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.boundary_sta, 16);
                    MyPage.ListImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.boundary_sta, 32);
                    MyPage.Text = ResourceHelper.GetString(Resources.Strings.strClassificationBoundary);

                    if (e.ParentPageNode != null)
                    {
                        CyPageNode MyNode = e.ParentPageNode.PageNodes.Add(MyPage);
                    }
                    else
                    {
                        CyPageNode MyNode = e.PageContainer.PageNodes.Add(MyPage);
                    }
                }
                // The PSI detail settings page, shown with the psi bitmap.
                if (sender is PsiDetailProperties)
                {
                    PsiDetailProperties MyProps = sender as PsiDetailProperties;
                    PsiDetailPage MyPage = new PsiDetailPage();

                    MyPage.SetDataReference(MyProps);
                    MyPage.TreeImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.psi_sta, 16);
                    MyPage.ListImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.psi_sta, 32);
                    MyPage.Text = ResourceHelper.GetString(Resources.Strings.strPsiDetail);

                    if (e.ParentPageNode != null)
                    {
                        e.ParentPageNode.PageNodes.Add(MyPage);
                    }
                    else
                    {
                        CyPageNode MyPageNode = e.PageContainer.PageNodes.Add(MyPage);
                    }
                }
                // The module page needs to know whether the detail currently held by mainControl
                // is in module mode.
                if (sender is PsiModuleProperties)
                {
                    // GetElement may return null when no detail is active; the flag is then false
                    // instead of reading PsiProps.
                    PsiDetailElement moduleParentElement = mainControl.GetElement();
                    bool IsOpenMoudleElement = (moduleParentElement != null) ? moduleParentElement.PsiProps.Modus == ePsiThermModus.psiTherm_Module : false;

                    PsiModuleProperties MyProps = sender as PsiModuleProperties;
                    // The flag is passed to the page constructor, so it is fixed at creation and
                    // not updated if the mode changes while the dialog is open.
                    PsiModuleElementPage MyPage = new PsiModuleElementPage(IsOpenMoudleElement);

                    MyPage.SetDataReference(MyProps);
                    // Unlike the other branches, the images come straight from the project
                    // resources and not through ResourceHelper.LoadBitmap.
                    MyPage.TreeImage = Properties.Resources.Module16;
                    MyPage.ListImage = Properties.Resources.Module32;
                    MyPage.Text = Resources.Strings.strModuleProperties;

                    if (e.ParentPageNode != null)
                    {
                        e.ParentPageNode.PageNodes.Add(MyPage);
                    }
                    else
                    {
                        e.PageContainer.PageNodes.Add(MyPage);
                    }
                }
                // U-value section properties get their own settings page.
                if (sender is UValueSectionProperties)
                {
                    UValueSectionProperties MyProps = sender as UValueSectionProperties;
                    UValueSectionPage MyPage = new UValueSectionPage();

                    MyPage.SetDataReference(MyProps);
                    MyPage.TreeImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.uwert_sta, 16);
                    MyPage.ListImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.uwert_sta, 32);
                    MyPage.Text = ResourceHelper.GetString(Resources.Strings.strUSctionProp);

                    if (e.ParentPageNode != null)
                    {
                        CyPageNode MyNode = e.ParentPageNode.PageNodes.Add(MyPage);
                    }
                    else
                    {
                        CyPageNode MyNode = e.PageContainer.PageNodes.Add(MyPage);
                    }
                }
                // Color bar properties get their own setup page.
                if (sender is ColorBarProperties)
                {
                    ColorBarProperties MyProps = sender as ColorBarProperties;
                    ColorBarPage MyPage = new ColorBarPage();

                    MyPage.SetDataReference(MyProps);
                    MyPage.TreeImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.uwert_sta, 16);
                    MyPage.ListImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.uwert_sta, 32);
                    MyPage.Text = ResourceHelper.GetString(Resources.Strings.strColorBarSetup);

                    if (e.ParentPageNode != null)
                    {
                        CyPageNode MyNode = e.ParentPageNode.PageNodes.Add(MyPage);
                    }
                    else
                    {
                        CyPageNode MyNode = e.PageContainer.PageNodes.Add(MyPage);
                    }
                }


                // Material legend properties get their own page.
                if (sender is MaterialLegendProperties)
                {
                    MaterialLegendProperties MyProps = sender as MaterialLegendProperties;
                    MaterialLegendPage MyPage = new MaterialLegendPage();

                    MyPage.SetDataReference(MyProps);
                    MyPage.TreeImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.matLegende_sta, 16);
                    MyPage.ListImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.matLegende_sta, 32);
                    MyPage.Text = ResourceHelper.GetString(Resources.Strings.strMatLegendCaption);

                    if (e.ParentPageNode != null)
                    {
                        CyPageNode MyNode = e.ParentPageNode.PageNodes.Add(MyPage);
                    }
                    else
                    {
                        CyPageNode MyNode = e.PageContainer.PageNodes.Add(MyPage);
                    }
                }

                // Boundary legend properties get their own page.
                if (sender is BoundaryLegendProperties)
                {
                    BoundaryLegendProperties MyProps = sender as BoundaryLegendProperties;
                    BoundaryLegendPage MyPage = new BoundaryLegendPage();

                    MyPage.SetDataReference(MyProps);
                    MyPage.TreeImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.borderlegend_sta, 16);
                    MyPage.ListImage = (Image)ResourceHelper.LoadBitmap(Resources.BitmapNames.borderlegend_sta, 32);
                    MyPage.Text = ResourceHelper.GetString(Resources.Strings.strBorderLegPage);

                    if (e.ParentPageNode != null)
                    {
                        CyPageNode MyNode = e.ParentPageNode.PageNodes.Add(MyPage);
                    }
                    else
                    {
                        e.PageContainer.PageNodes.Add(MyPage);
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Logs the stack trace against this plug-in instance.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// Does nothing with the CancelEventArgs, so this handler never cancels saving a version.
        /// </summary>
        void MyPsiTherm_BeginSaveVersion(CancelEventArgs e)
        {
        }

        /// <summary>
        /// ViewActivated Event.
        /// </summary>
        /// <param name="e">ViewEventArgs</param>
        void MyPsiTherm_ViewActivated(ViewEventArgs e)
        {
            // Errors anywhere in the activation path are logged rather than passed on to the host.
            try
            {
                // The three guards stop at the first missing link of View, ViewMap and ViewMan,
                // because the key check below walks all three.
                if (e.View == null)
                {
                    return;
                }
                if ( e.View.ViewMap == null )
                {
                    return;
                }
                if ( e.View.ViewMap.ViewMan == null)
                {
                    return;                    
                }
                // Only views whose view manager carries the PSI detail key get the PsiTherm setup;
                // every other view falls through to the document viewer toolbox below.
                if (e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_PSIDETAIL_GUID) //! Nur für PSI
                {
                    BFoil MyBFoil = e.View.ViewMap.ViewFoil;

                    // The detail is looked up among the objects on the view's foil; a view can
                    // exist without one, for example after loading.
                    PsiDetailElement MyPsiDetail = PsiDetailElement.Find(MyBFoil.BaseObjectList);

                    if (MyPsiDetail == null)
                    {
                        // Wiederherstellung der Volume in Elemente


                        CreatePsiDetail(e.View.ViewName, e.View, e.View.ViewMap as ViewMapGeo,
                                        e.View.ViewMap.ViewMan as ViewManGraphics, e.View.ViewMap.ViewFoil as BView2D,
                                        true);

                        // After CreatePsiDetail the foil is searched again, so MyPsiDetail now
                        // refers to the newly created element.
                        MyPsiDetail = PsiDetailElement.Find(MyBFoil.BaseObjectList);

                        // Every super element already lying on the foil is re-parented to the
                        // found detail so that elements and detail belong together again; objects
                        // that are not ISuperElement are left as they are.
                        foreach (IBaseObject elementsForBFoil in MyBFoil.BaseObjectList)
                        {
                            ISuperElement elementForBFoil = elementsForBFoil as ISuperElement;
                            if (elementForBFoil != null)
                            {
                                elementForBFoil.ParentObj = MyPsiDetail;
                            }
                        }
                    }

                    // The main control now edits this detail's properties for this view.
                    mainControl.SetPsiDetailPropertiesReference(MyPsiDetail.PsiProps, e.View);

                    // Brings the PsiTherm main control to the front in the toolbox.
                    Application.MDIParent.ActivateToolboxItem(mainControl);

                    // Enables the plug-in's category tools for this view.
                    EnableCategoryTools(true);

                    // The toolbar tools are activated only on the first PSI view activation; later
                    // activations skip this until toolbarToolsAdded is reset by EndNew or
                    // SuperTools_ResetCategory.
                    if (!toolbarToolsAdded)
                    {
                        // The flag is set before the lookup, so if the category object is not
                        // found the activation is not tried again.
                        toolbarToolsAdded = true;

                        //! Infragistic Toolbartools for PsiTherm hinzufügen
                        object MyCategory = Application.MDIParent.CategoryGetToolObject(categoryToolsData.CategoryID);
                        // CategoryGetToolObject may return null, in which case no toolbar tools
                        // are activated.
                        if (MyCategory != null)
                            Application.MDIParent.MainToolbarsManager_ActivatePluginTools(MyCategory);
                    }

                }
                else
                {
                    // Non-PSI views show the document viewer toolbox instead and disable the
                    // plug-in's category tools.
                    Application.MDIParent.ActivateToolboxItemDocViewer();

                    EnableCategoryTools(false);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
        /// <summary>
        /// The ViewDeactivate Event.
        /// </summary>
        /// <param name="e">ViewEventArgs</param>
        void MyPsiTherm_ViewDeactivate(ViewEventArgs e)
        {
        }

        #endregion

        /// <summary>
        /// Handles toolbar requests from the main window; mainControl is created lazily here.
        /// </summary>
        void MyPsiTherm_Toolbar(MDIParentToolEventHandlerArgs e)
        {
            try
            {
                // The main control is created on the first toolbar event if it does not exist yet,
                // so later handlers can rely on it.
                if (mainControl == null)
                {
                    CreateMainControl();
                }

                // Wenn die "normale" Ansicht (with Ribbon-Bar Schalter im Einstellungs Dialog)
                if (e.typ == eMDIParentToolEventHandlerTyp.IsVerticalToolbarVisibleAfterInitializeComponent)
                {
                    // After the vertical toolbar is set up, the category tools are disabled unless
                    // the active view manager is a PSI detail one; with no active view manager
                    // nothing changes.
                    if (Application.ActiveViewMan != null)
                    {
                        if (Application.ActiveViewMan.ViewManKey != VIEMAN_PSIDETAIL_GUID)
                        {
                            EnableCategoryTools(false);
                        }
                    }
                }

                // Supplies tooltip text for a tool button.
                if (e.typ == eMDIParentToolEventHandlerTyp.ShowTooltip_ForToolButton)
                {
                    // Both the tool's text and the localized command text are lowercased, making
                    // the substring test case-insensitive.
                    string s = e.eventTool.ToString().ToLower();


                    string s2 = ResourceHelper.GetString(Resources.Strings.strCommandGetGenISOPos);
                    s2 = s2.ToLower();
                    // The 'not available' tooltip is chosen only when the tool text contains that
                    // command text and the field ag is below 5.
                    if (s.IndexOf(s2, 0) >= 0 && ag < 5)
                    {
                        e.resultObject = ResourceHelper.GetString(Resources.Strings.strToolTipUseNotAvailable);
                    }

                    // The general tooltip is used only when nothing set resultObject before, so a
                    // value from the branch above or from elsewhere is kept.
                    if (e.resultObject == null)
                    {
                        e.resultObject = ResourceHelper.GetString(Resources.Strings.strToolTipUse);
                    }
                }


            }
            catch (Exception ex)
            {
                // Logs the stack trace against this plug-in instance.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        #region Ereignissbehandlung für Dokumente

        /// <summary>
        /// BeginSave Event.
        /// </summary>
        /// <param name="e">DocumentEventArgs</param>
        void MyPsiTherm_BeginSave(DocumentEventArgs e)
        {
        }

        /// <summary>
        /// EndNew
        /// </summary>
        /// <param name="e"></param>
        void MyPsiTherm_EndNew(DocumentEventArgs e)
        {
            // A new document resets the flag, so the toolbar tools are activated again at the next
            // PSI view activation.
            toolbarToolsAdded = false;

            if (e.Document != null)
            {
                // Removing the handler before adding it keeps exactly one subscription even if
                // EndNew fires more than once for the same document; removing a delegate that is
                // not subscribed has no effect.
                e.Document.DocumentBaseObjectModified -= new Brivelin.CyCore.Document.DocumentBaseObjectEventHandler(MyPsiTherm_DocumentBaseObjectModified);
                e.Document.DocumentBaseObjectModified += new Brivelin.CyCore.Document.DocumentBaseObjectEventHandler(MyPsiTherm_DocumentBaseObjectModified);
            }
        }

        /// <summary>
        /// Set filename for new File.
        /// </summary>
        /// <param name="e"></param>
        void MyPsiTherm_SetFilename(DocumentEventArgs e)
        {
            try
            {
                // This call runs before the null checks on e; if it throws, the empty catch below
                // drops the exception and the document keeps no file name.
                PsiDetailElement MyActivePsiDetail = mainControl.GetElement();

                ePsiThermModus MyModus = (MyActivePsiDetail != null) ? MyActivePsiDetail.PsiProps.Modus : default(ePsiThermModus);


                if (e != null)
                {
                    if (e.Document != null)
                    {
                        // A file name is proposed only for documents that do not have one yet.
                        if (String.IsNullOrEmpty(e.Document.DocumentFileName))
                        {
                            // The name comes from the position number and first name line of the
                            // detail held by the main control.
                            PsiDetailElement MyPsiDetail = GetMainControlElement();
                            //Sobald neues PSIDetail erstellt wird
                            if (MyPsiDetail != null && MyPsiDetail.PsiProps != null)
                            {
                                // If either part is missing, the user is asked to edit the
                                // position lettering first.
                                if (String.IsNullOrEmpty(MyPsiDetail.PsiProps.GenePosNum) 
                                    || String.IsNullOrEmpty(MyPsiDetail.PsiProps.GenePosName1))
                                {
                                    EditPositionLettering(MyPsiDetail.PsiProps);
                                }
 
                                // For example, number "12" and name "Wall" give "12 Wall";
                                // characters invalid in a path are removed and the ends trimmed.
                                string sName = String.Format("{0} {1}", MyPsiDetail.PsiProps.GenePosNum, MyPsiDetail.PsiProps.GenePosName1);
                                sName = PsiThermUtils.RemoveInvalidPathCharacters(sName);
                                sName = sName.Trim();

                                //Neue Module-Datei
                                if (MyActivePsiDetail != null && MyActivePsiDetail.PsiProps.Modus == ePsiThermModus.psiTherm_Module)
                                {

                                    // In module mode the module element's properties are filled
                                    // from the position data as well.
                                    PsiModuleElement MyMPsiDetail = MyActivePsiDetail.GetModuleElement();

                                    if (MyMPsiDetail != null)
                                    {
                                        PsiModuleProperties MyMPsiDetailProps = MyMPsiDetail.PsiModuleProperties;

                                        // If the module element has no properties object yet, a
                                        // new one is created and added to its properties.
                                        if (MyMPsiDetailProps == null)
                                        {
                                            MyMPsiDetailProps = new PsiModuleProperties(typeof(PsiModuleElement), 0);
                                            int i = MyMPsiDetail.Properties.Add(MyMPsiDetailProps);
                                        }

                                        // Only empty values are filled, so a name or description
                                        // the user already entered is kept.
                                        if (String.IsNullOrEmpty(MyMPsiDetailProps.Name))
                                        {
                                            MyMPsiDetailProps.Name = MyPsiDetail.PsiProps.GenePosNum;
                                        }

                                        if (String.IsNullOrEmpty(MyMPsiDetailProps.Description))
                                        {
                                            MyMPsiDetailProps.Description = MyPsiDetail.PsiProps.GenePosName1;
                                        }
                                    }
                                }

                                // When both parts are empty the formatted " " trims down to an
                                // empty string, and no file name is set.
                                if (sName.Length > 0)
                                {
                                    // The default folder is taken from the document file type's IO
                                    // registry.
                                    Brivelin.PrilaZo.IO.IORegister MyIOReg = Brivelin.PrilaZo.IO.IOManager.IORegistry[Brivelin.PrilaZo.IO.CyFileType.Document];
                                    // The last used folder wins; the user folder is the fallback.
                                    string sPath = (!String.IsNullOrEmpty(MyIOReg.DefaultPaths.LastUsedPath)) ? MyIOReg.DefaultPaths.LastUsedPath : MyIOReg.DefaultPaths.UserPath;
                                    // With no folder at all the document stays without a name.
                                    if (String.IsNullOrEmpty(sPath))
                                    {
                                        return;
                                    }
                                    // For example, folder "C:\Projects" and name "12 Wall" give
                                    // "C:\Projects\12 Wall", with no extension added here.
                                    e.Document.DocumentFileName = String.Format("{0}\\{1}", sPath, sName);
                                }
                            }
                        }
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// DocumentBaseObjectModified Event.
        /// </summary>
        /// <param name="MyDoc"></param>
        /// <param name="e"></param>
        void MyPsiTherm_DocumentBaseObjectModified(Document MyDoc, BaseObjectEventArgs e)
        {
            // Reacts only to objects being added to the document; any exception is discarded.
            try
            {
                BaseObjectEventDescription eventDesc = e.Description;
                if (eventDesc == BaseObjectEventDescription.Added) //Insert
                {
                    // Module symbols are inserted without the notice.
                    if (e.Sender is PsiModuleSymbol)
                    {
                        return;
                    }
                    // Senders that are not BSymbol are ignored.
                    BSymbol Sender = e.Sender as BSymbol;

                    if (Sender != null)
                    {
                        bool IsPsiThermSymbol = false;
                        // A symbol counts as PsiTherm content as soon as one of its V2D objects is
                        // a PsiThermElement; the loop stops at the first hit.
                        foreach (Brivelin.CyCore.V2D.V2DObject V2DObject in Sender.V2DObjects)
                        {
                            if (V2DObject is IV2DPsiThermElement)
                            {
                                IsPsiThermSymbol = true;
                                break;
                            }
                        }

                        // The notice is shown unless its static dontShow flag is set, which
                        // applies across all documents.
                        if (IsPsiThermSymbol == true && ShowMessagePsiThemSymbol.dontShow == false)
                        {
                            // The dialog is modal and disposed right after it closes.
                            using (ShowMessagePsiThemSymbol MyShowMessagePsiThemSymbol = new ShowMessagePsiThemSymbol())
                            {
                                DialogResult MyResult = MyShowMessagePsiThemSymbol.ShowDialog();
                            }
                        }
                    }
                }
            }
            catch
            {
            }
        }
        #endregion

        #region WebHelp-Anfragen

        /// <summary>
        /// Shows the help contents.
        /// </summary>
        /// <param name="view"></param>
        void MyPsiTherm_GetHtmlView(IView view)
        {
            try
            {
                // The localized string holds the help file to open.
                string startHtmlFilename = ResourceHelper.GetString(Resources.Strings.strCyPsiThermHelp);

                // Opens the help with the table of contents, owned by the main window; errors from
                // a missing help file are ignored.
                System.Windows.Forms.Help.ShowHelp(Application.MDIForm, startHtmlFilename, HelpNavigator.TableOfContents);
            }
            catch
            {

            }
        }
        #endregion

        #region CategoryTool - Eventhandlers

        /// <summary>
        /// Delete all Plugintools
        /// </summary>
        /// <param name="aView"></param>
        /// <param name="CategoryKey"></param>
        void MyPsiTherm_ToolbarCategoryRemove(IView aView, System.Guid CategoryKey)
        {
            try
            {
                // Removing the category disables the category tools.
                SuperTools_OnEndCategoryRemove(aView);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        void MyPsiTherm_ToolbarCategoryClear(IView aView, System.Guid CategoryKey)
        {
            try
            {
                // Clearing the category disables the tools and resets the toolbar flag, so the
                // tools are activated again at the next PSI view activation.
                SuperTools_SetCategoryTools(aView, false, true);
                SuperTools_ResetCategory();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        void MyPsiTherm_ToolbarCategoryStart(IView aView, System.Guid CategoryKey)
        {
            try
            {
                // Starting the category enables the tools.
                SuperTools_SetCategoryTools(aView, true, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Switches the plug-in's category tools on or off (the module tools, as a view change
        /// does); the view and the last flag are not read.
        /// </summary>
        void SuperTools_SetCategoryTools(IView aView, bool enable, bool update)
        {
            EnableCategoryTools(enable);
        }

        /// <summary>
        /// The plug-in tools are added to the main toolbar again with the next detail view.
        /// </summary>
        void SuperTools_ResetCategory()
        {
            // Only this flag is cleared; the tools already in the toolbar are not removed here.
            toolbarToolsAdded = false;
        }

        void SuperTools_OnEndCategoryRemove(IView aView)
        {
            // Removal and clearing both disable the tools in the same way.
            SuperTools_SetCategoryTools(aView, false, true);
        }

        void MyPsiTherm_ToolbarCategoryEnd(IView aView, System.Guid CategoryKey)
        {
            // Nothing is done when the category ends.
            try
            {
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }


        /// <summary>
        /// Wir möchten ein Rechteck zeichnen!
        /// </summary>
        static void MySuperTool_SetupRect(IView aView, System.Guid CategoryKey)
        {
            // Like the other static setup handlers, it does nothing unless there is a view, it is
            // a graphic view and it has a document.
            try
            {
                if (aView != null)
                {
                    if (aView.IsGraphicView)
                    {
                        if (aView.Document != null)
                        {
                            // The rectangle tool works on the active foil with a localized
                            // caption, the argument 2 and the OutsideRect type.
                            Tool MyTool = new ToolRectangleEx(
                                                                        aView.Document,
                                                                        aView.ActiveFoil,
                                                                        ResourceHelper.GetString(Resources.Strings.strCommandWindowRect),
                                                                        2,
                                                                        ToolRectangle.RectType.OutsideRect
                                                                        );

                            // Pushing the tool onto the document's tool stack makes it the current
                            // tool.
                            aView.Document.ToolStack.Push(MyTool, true);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Being static, these handlers log without an owner object.
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }


        /// <summary>
        /// Draw a polygon for a new element
        /// </summary>
        static void MySuperTool_SetupPolygon(IView aView, System.Guid CategoryKey)
        {
            try
            {
                if (aView != null)
                {
                    if (aView.IsGraphicView)
                    {
                        if (aView.Document != null)
                        {
                            // The super element tool draws a closed polygon on the active foil.
                            Tool MyTool = new SuperElementPolyTool(
                                                                    aView.Document,
                                                                    aView.ActiveFoil,
                                                                    ResourceHelper.GetString(Resources.Strings.strNewElementLbl),
                                                                    ToolPolygon.PolyType.ClosedPolygon
                                                                );
                            aView.Document.ToolStack.Push(MyTool, true);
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
        /// CategoryTool - Insert a PsiDetail with all elements to build a base
        /// </summary>
        static void MySuperTool_SetupPSI_cross_section(IView aView, System.Guid CategoryKey)
        {
            try
            {
                if (aView != null)
                {
                    if (aView.IsGraphicView)
                    {
                        if (aView.Document != null)
                        {
                            // Creates the cross-section tool for inserting a PSI detail on the
                            // active foil.
                            Tool MyTool = new ToolEleCrossSec(
                                                                aView.Document,
                                                                aView.ActiveFoil,
                                                                ResourceHelper.GetString(Resources.Strings.strDetailLbl)
                                                                );
                            aView.Document.ToolStack.Push(MyTool, true);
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
        /// CategoryTool - Insert a heat source
        /// </summary>
        static void MySuperTool_SetupHeatBounary(IView aView, System.Guid CategoryKey)
        {
            try
            {
                if (aView != null)
                {
                    if (aView.IsGraphicView)
                    {
                        if (aView.Document != null)
                        {
                            // Creates the heat source tool for the active foil.
                            Tool MyTool = new ToolHeatSource(
                                                                aView.Document,
                                                                aView.ActiveFoil,
                                                                ResourceHelper.GetString(Resources.Strings.strHeatSourceHeadType1)
                                                               );
                            aView.Document.ToolStack.Push(MyTool, true);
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
        /// Insert a new NPoint Boundary
        /// </summary>
        static void MySuperTool_InsertBoundaryNPoint2(IView aView, System.Guid CategoryKey)
        {
            try
            {
                if (aView != null)
                {
                    if (aView.IsGraphicView)
                    {

                        if (aView.Document != null)
                        {
                            // Outside boundary line drawn as an open polygon; this and the next
                            // handler differ only in the final argument, 2 here.
                            Tool MyTool = new ToolBoundaryNPts(aView.Document,
                                                     aView.ActiveFoil,
                                                     ResourceHelper.GetString(Resources.Strings.strCommandInsertExternBoundaryLine),
                                                     ToolPolygon.PolyType.OpenPolygon,
                                                     BoundaryType.outside,
                                                     2);
                            aView.Document.ToolStack.Push(MyTool, true);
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
        /// Insert a new NPoint Boundary
        /// </summary>
        static void MySuperTool_InsertBoundaryNPoint9999(IView aView, System.Guid CategoryKey)
        {
            try
            {
                if (aView != null)
                {
                    if (aView.IsGraphicView)
                    {
                        if (aView.Document != null)
                        {
                            // Same outside boundary tool as above, with 9999 as the final
                            // argument.
                            Tool MyTool = new ToolBoundaryNPts(aView.Document,
                                                     aView.ActiveFoil,
                                                     ResourceHelper.GetString(Resources.Strings.strCommandInsertExternBoundaryLine),
                                                     ToolPolygon.PolyType.OpenPolygon,
                                                     BoundaryType.outside,
                                                     9999);
                            aView.Document.ToolStack.Push(MyTool, true);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }

        #endregion
    }
}
