/*
 * Reacts to host view and document events for the plug-in and configures views it creates. On view
 * activation it classifies the view by its view-manager key or type, binds the main control to the
 * active detail element's properties, and shows or hides toolbar tools for that kind of view.
 * Project start builds a 3D view, styles it, excludes shell foils and includes the mandatory
 * elements found on the document's last internal foil. The toolGroupActivated flag is set in
 * ActivatedView and cleared in ClosedDocument. Most handlers catch exceptions and log them instead
 * of passing them to the host.
 */
using System;
using System.Drawing;
using System.Diagnostics;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;
using Brivelin.CyCore;
using Application = Brivelin.CyCore.Application;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Licensing;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using Brivelin.PlugIns.PsiTherm3D.Forms;
using Infragistics.Win.UltraWinToolbars;

namespace Brivelin.PlugIns.PsiTherm3D
{
	public partial class PsiTherm3D : IPlugIn, ILicenseComponent, ILicenseComponentDialog
	{
        #region IPlugIn members

        private void ActivatedView(ViewEventArgs e)
        {
            try
            {
                if (e.View == null) //Protection against "closeall", despite the fact this event does not occur then
                {
                    return;
                }

                // Every later branch dereferences e.View.ViewMap.ViewMan, so a missing map or
                // manager ends the handler before any toolbar state changes.
                if (e.View.ViewMap == null)
                {
                    return;
                }

				if (e.View.ViewMap.ViewMan == null)
					return;

				// A view counts as the plug-in's own when its manager key is the detail or
				// perspective key, or its manager is a top-view or section manager. Section views
				// are matched here by type, but below by the section key.
				if ((e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_PSIDETAIL3D_GUID) ||
					(e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_PERSPECTIVE_GUID) ||
					(e.View.ViewMap.ViewMan is ViewManTopView) ||
                    (e.View.ViewMap.ViewMan is ViewManSection))
				{
					BView view = e.View.ViewMap.ViewFoil as BView;
					if ((e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_PERSPECTIVE_GUID) ||
						(e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_SECTIONVIEW_GUID))
					{
						// The hard cast throws if the view foil is not a BFoil; the catch at the
						// end of the method logs it.
						Plot2DElement plotElementOfView = Plot2DElement.GetPlotData2DFromFoil((BFoil)e.View.ViewMap.ViewFoil);
						if (plotElementOfView != null)
						{
							// Gives the plot element a default property set when it has none, so
							// later code can read Plot2DProps.
							if (plotElementOfView.Plot2DProps == null)
							{
								plotElementOfView.Properties.Add(new Plot2DProperties(typeof(Plot2DElement), 0));
							}
						}
					}


					// With no active detail element the control is not rebound and the tool group
					// is not activated, but the panel visibility below is still updated.
					PsiDetail3DElement psiThermElement = GetActivePsiDetail3DElement();
					if (psiThermElement != null)
					{
						mainControl.SetPsiDetailPropertiesReference(psiThermElement.DetailProps, e.View);

						Application.MDIParent.ActivateToolboxItem(mainControl);

						// The second argument is true only for perspective or section-key views.
						TuneOtherViewDependTools(true, e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_PERSPECTIVE_GUID ||
							e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_SECTIONVIEW_GUID); //show user specific elements

						// toolGroupActivated makes the tool group activation run once per document; ClosedDocument
						// clears it so the next document activates the group again.
						if (!toolGroupActivated)
						{
							// The flag is set before activation, so the group is activated once
							// per document even if the category lookup returns null.
							this.toolGroupActivated = true;

							//Actually expand group but force MainToolBar to remember it expanded (necc. if user switched to another group before module was activated)
							Object objEvent = Application.MDIParent.CategoryGetToolObject(this.CategorieData.CategoryID);
							if (objEvent != null)
							{
								Application.MDIParent.MainToolbarsManager_ActivatePluginTools(objEvent); //"Activate" tools
							}
						}
					}
				}
				else
				{	//No PSPTherm3D View/Document
					// Views of other modules get the document viewer toolbox and have the
					// module-specific elements hidden.
					Application.MDIParent.ActivateToolboxItemDocViewer();
					TuneOtherViewDependTools(false, false); //hide user specific elements
				}

				//Update size variant panel
				if ((e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_PERSPECTIVE_GUID) ||
					(e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_SECTIONVIEW_GUID))
				{
					// Size variant panel: perspective and section views keep only the device
					// margins tool visible among these.
					Application.MDIParent.CategoryVisibleTool("Strg02", false);
					Application.MDIParent.CategoryVisibleTool("Strg03", false);
					Application.MDIParent.CategoryVisibleTool("Strg04", false);
					Application.MDIParent.CategoryVisibleTool("Strg06", false);
					Application.MDIParent.CategoryVisibleTool("Strg07", false);
					Application.MDIParent.CategoryVisibleTool("Strg08", false);
					Application.MDIParent.CategoryVisibleTool("Strg09", false);
					Application.MDIParent.CategoryVisibleTool("Devicemargins", true);
				}
				else if ((e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_PSIDETAIL3D_GUID) ||
						 (e.View.ViewMap.ViewMan is ViewMan3D))
				{
					// Because the perspective and section keys are tested first, this branch
					// covers detail-key views and every other ViewMan3D view.
					Application.MDIParent.CategoryVisibleTool("Strg02", true);
					Application.MDIParent.CategoryVisibleTool("Strg03", true);
					Application.MDIParent.CategoryVisibleTool("Strg04", false);
					Application.MDIParent.CategoryVisibleTool("Strg06", false);
					Application.MDIParent.CategoryVisibleTool("Strg07", false);
					Application.MDIParent.CategoryVisibleTool("Strg08", false);
					Application.MDIParent.CategoryVisibleTool("Strg09", false);

					Application.MDIParent.CategoryVisibleTool("Devicemargins", false);
				}
				else
				{
					// Any remaining view, including top views, shows most of the size tools and
					// the case indicator.
					Application.MDIParent.CategoryVisibleTool("Strg02", true);
					Application.MDIParent.CategoryVisibleTool("Strg03", false);

					Application.MDIParent.CategoryVisibleTool("Strg04", true);
					Application.MDIParent.CategoryVisibleTool("Strg06", true);
					Application.MDIParent.CategoryVisibleTool("Strg07", true);
					Application.MDIParent.CategoryVisibleTool("Strg08", true);
					Application.MDIParent.CategoryVisibleTool("Strg09", true);
					Application.MDIParent.CategoryVisibleTool("Devicemargins", true);

					//For PSPTherm3D specific CASE INDICATOR
					Application.MDIParent.CategoryVisibleTool("OwnStrg01", true);
				}

				//Update object tool selection panel
				if ((e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_PERSPECTIVE_GUID) ||
					(e.View.ViewMap.ViewMan.ViewManKey == VIEMAN_SECTIONVIEW_GUID))
				{
					// Object tool panel: perspective and section views show only tools 2 and 3 and
					// the case indicator.
					Application.MDIParent.CategoryVisibleTool("Objectselectiontools1", false);

					Application.MDIParent.CategoryVisibleTool("OwnStrg01", true);

					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools2", true);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools3", true);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools4", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools5", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools6", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools7", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools8", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools9", false);

					// UpdateUI is called after each set of visibility changes so the toolbar
					// reflects them.
					Application.MDIParent.UpdateUI();
				}
				else if (e.View.ViewMap.ViewMan is ViewMan3D)
				{
					// This test is on type only, so a detail-key view whose manager is not a
					// ViewMan3D falls through to the last branch.
					Application.MDIParent.CategoryVisibleTool("Objectselectiontools1", false);

					Application.MDIParent.CategoryVisibleTool("OwnStrg01", true);

					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools2", true);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools3", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools4", true);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools5", true);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools6", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools7", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools8", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools9", true);
					Application.MDIParent.UpdateUI();
				}
				else
				{
					// All other views show tools 1, 2, 3 and 6 to 9.
					Application.MDIParent.CategoryVisibleTool("Objectselectiontools1", true);

					Application.MDIParent.CategoryVisibleTool("OwnStrg01", true);

					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools2", true);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools3", true);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools4", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools5", false);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools6", true);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools7", true);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools8", true);
					Application.MDIParent.CategoryVisibleTool("ObjectToolSelectionTools9", true);
					Application.MDIParent.UpdateUI();
				}
            }
            catch (Exception exc)
            {
                // Only the stack trace is logged, not the exception message.
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }

        private void DeactivatedView(ViewEventArgs e)
        {
        }

        private void ClosedDocument(DocumentEventArgs e)
        {
            // Clearing the flag makes the next ActivatedView of a plug-in view activate the tool
            // group again.
            this.toolGroupActivated = false; //Reset
        }

        private void HelpTopics(IView view)
        {
            try
            {
                // Opens the help file named in the resources at its table of contents; the empty
                // catch drops any failure silently.
                Help.ShowHelp(Application.MDIForm, 
					ResourceHelper.GetString("PsiTherm3D.HelpFileName"), HelpNavigator.TableOfContents);
            }
			catch
			{
			}
        }

        private void RunProjectStartCategory(ProjectStartCategorieEventArgs e)
        {
            try
            {
                Document dataDoc = e.dataDoc as Document;
				BFoil dataFoil = e.dataFoil as BFoil;

                // Stores the template's scale in a field for later use.
                scaleForPerspectiveDrawings = e.scale; //Transfer scale of psitherm project template

				//3D View
				ViewMan viewMan3DModePSPTherm = new ViewMan3D(dataDoc);
				IView view3DModePSPTherm = Application.MDIParent.CreateView(dataDoc, viewMan3DModePSPTherm, dataFoil, false);
				if (view3DModePSPTherm == null)
				{
					// Thrown into the local catch, which logs it and hands back null to the
					// caller.
					throw new BaseException("View cannot be created!");
				}
				ViewMap3D viewMap3DModePSPTherm = view3DModePSPTherm.ViewMap as ViewMap3D;
				if (viewMap3DModePSPTherm == null)
				{
					// This return leaves e.returnedData as it was.
					return;
				}
				viewMap3DModePSPTherm.ActiveFoil = viewMap3DModePSPTherm.ViewFoil;

				//ViewManKey
				viewMan3DModePSPTherm.ViewManKey = VIEMAN_PSIDETAIL3D_GUID;
				// The view foil is cast to BView3D; Apply3DSettings returns early when that gives
				// null.
				BView3D view3D = viewMap3DModePSPTherm.ViewFoil as BView3D;

				//Basics
				string psiDetailExplorerName = ResourceHelper.GetString("ProjectDefaultElementPsiDetail");
				view3D.ViewProps.ObjectName = psiDetailExplorerName;
				Apply3DSettings(view3D);

				//Exclude shell foils from the view
				ShowOptinal3DObjectsOfProject(dataDoc, viewMan3DModePSPTherm);
				
				//Review and include elements (CASE INDICATOR)
				BFoilInternal thermalViewFoil = ThermalViewFoilof(dataDoc);
                // thermalViewFoil is null when the document group holds no internal foil.
                IncludeMandatoryElementsOfPsiDetailFoil(
																psiDetailExplorerName, 
																view3DModePSPTherm, 
																viewMap3DModePSPTherm, 
																(BFoil)thermalViewFoil);

                viewMap3DModePSPTherm.ShowAll();

				// Fires the applied-data notification with no data argument.
				view3D.FireAppliedData(null);
				
				if (viewMap3DModePSPTherm != null)
				{
					viewMap3DModePSPTherm.ShowAll();
				}

                // The caller receives the new view through the event arguments.
                e.returnedData = view3DModePSPTherm;
            }
            catch (Exception exc)
            {
                Logging.Log(this, "PSITHERM3D could not be created", exc, LoggingType.Error);
                e.returnedData = null;
            }
        }

		/// <summary>
		/// Returns the last internal foil of the document group of dataDoc
		/// </summary>
		private static BFoilInternal ThermalViewFoilof(Document dataDoc)
		{
			if (dataDoc == null)
			{
				return null;
			}
			// Every internal foil overwrites this variable, so the last one in list order is
			// returned. Example: list [A internal, B shell, C internal] gives C.
			BFoilInternal firstViewFoil = null;
			IIBaseObjectEnumerator bfe = dataDoc.DocumentGroup.BaseObjectList.GetEnumerator();
			try
			{
				while (bfe.MoveNext())
				{
					BaseObject bo = bfe.Current as BaseObject;
					if (bo is BFoilInternal) //Thermalviewfoil is not derived from BView3D, but from BFoilInternal
					{
						firstViewFoil = bo as BFoilInternal; //LAST VIEW IS PSPTherm3D, New views are added to beginning of list
					}
				}
			}
			finally
			{
				// The enumerator is disposed in finally, as foreach would do, so it is released
				// even if MoveNext throws.
				IDisposable disposable = bfe as IDisposable;
				if (disposable != null)
				{
					disposable.Dispose();
				}
			}
			return firstViewFoil;
		}

		/// <summary>
		/// Excludes the shell foils of dataDoc from the view of viewMan3DModePSPTherm
		/// </summary>
		static void ShowOptinal3DObjectsOfProject(Document dataDoc, ViewMan viewMan3DModePSPTherm)
        {
			// The Contains check keeps the exclusion list free of duplicates, so this can run
			// again on the same view, as ViewIndexChanged does.
			foreach (IBaseObject io in dataDoc.DocumentGroup.BaseObjectList)
            {
                BaseObject bo = io as BaseObject;
                if (bo is BFoilShell)
                {
                    if (!viewMan3DModePSPTherm.ViewVisibilities.ExcludedFoils.Contains(bo))
                    {
                        int indx = viewMan3DModePSPTherm.ViewVisibilities.ExcludedFoils.Add(bo);
                    }
                }
            }
        }

		/// <summary>
		/// Apply some settings for the newly created 3D view
		/// </summary>
		static void Apply3DSettings(BView3D view3D)
		{
			if (view3D == null)
			{
				return;
			}

			// Gouraud shading on a plain white background.
			view3D.VisuProps.DisplayMode = DisplayMode.Gouraud;
			view3D.VisuProps.BackgroundMode = BackgroundMode.Plain;
			view3D.VisuProps.BackgroundColor = Color.White;
		}

        /// <summary>
        /// Detail-key views are only zoomed to fit; any other 3D view is first styled and has shell
        /// foils excluded. Non-3D views are left unchanged.
        /// </summary>
        private void ViewIndexChanged(ViewEventArgs e)
        {
            try
            {
                if (e.View.ViewMap.ViewMan.ViewManKey.Equals(PsiTherm3D.VIEMAN_PSIDETAIL3D_GUID))
                {
					ViewMap3D viewMap3DModePSPTherm = e.View.ViewMap as ViewMap3D;
					if (viewMap3DModePSPTherm != null)
					{
						viewMap3DModePSPTherm.ZoomAll();
					}
				}
				else if (e.View.ViewMap is ViewMap3D)
				{
					Apply3DSettings(e.View.ViewMap.ViewFoil as BView3D);
					ShowOptinal3DObjectsOfProject(e.View.Document, e.View.ViewMap.ViewMan);

					ViewMap3D viewMap3DModePSPTherm = e.View.ViewMap as ViewMap3D;
					if (viewMap3DModePSPTherm != null)
					{
						viewMap3DModePSPTherm.ZoomAll();
					}
				}
            }
            catch (Exception exc)
            {
                Logging.Log(this, "AOL+ could not be set", exc, LoggingType.Error);
            }
        }

        private void ToolClick(MDIParentToolEventHandlerArgs e)
        {
            try
            {
				// The main control is created on demand before any tool is handled.
				if (mainControl == null) CreatePsiTherm3DCtrlForm();

                // Only left-button tool clicks are handled; other event types and buttons are
                // ignored.
                if ((e.typ == eMDIParentToolEventHandlerTyp.ToolClick) && (e.button == MouseButtons.Left))
                {
					ToolBase t = e.eventTool as ToolBase;
                    if (t != null)
                    {
						switch (t.Key)
						{
							//Det: "Change overhang geometry of eolprojekt element 3D"
							case "OwnStrg01":
								{
									// Uses the last internal foil of the active document to find
									// the detail element.
									BFoilInternal firstViewFoil = ThermalViewFoilof(Application.ActiveDocument);
									if (firstViewFoil != null)
									{
										PsiDetail3DElement eolProjectElement = PsiDetail3DElement.Find(firstViewFoil);

										if (eolProjectElement != null)
										{
											Document activeDocument = eolProjectElement.Document;
											// Removing and reinserting the element in its
											// document's view managers rebuilds its displayed
											// objects.
											activeDocument.ViewManRemove(eolProjectElement, true);
											activeDocument.ViewManInsert(eolProjectElement, true);
										}
									}
									break;
								}
							//Det: "Show/Hide guide render"
							case "OwnStrg02":
								{
									if (Application.ActiveViewMan != null)
									{
										// Toggles visibility of the guide roof element type in the
										// active view manager.
										Visibility visibilty = Application.ActiveViewMan.ViewVisibilities;
										if (visibilty.IsBaseObjectTypeVisible(typeof(GuideRoofElement)))
										{
											visibilty.SetBaseObjectTypeInvisible(typeof(GuideRoofElement));
										}
										else
										{
											visibilty.SetBaseObjectTypeVisible(typeof(GuideRoofElement));
										}

										// All objects are removed and inserted again so the
										// display follows the new visibility setting.
										Application.ActiveViewMan.RemoveAllObjects(true);
										Application.ActiveViewMan.InsertAllObjects();
										Application.ActiveViewMan.AdjustVisibility();
									}
									break;
								}
						}
                    }
                }
            }
            catch (Exception exc)
            {
                // Logs only the stack trace; the click is otherwise dropped.
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }

		#endregion IPlugIn members

    }
}
