/*
 * Initialize wires the PsiTherm plug-in into the host. It records the instance, reads the plug-in
 * data string to set the ISO flag, subscribes to document, view, application and dialog events,
 * and adds text variables. It then runs a license check for non-demo versions, settles the
 * professionalization level and the model element limit, and builds the tool category tree, the
 * modification-toolbar tools and the menu entries, turning many of them into dropdowns depending
 * on the level. Finally it registers element types, default style properties, a module-symbol IO
 * register and project start categories, and loads a boundary table from XML. A
 * LicenseExpiredException reaches the caller, but any other exception is logged and swallowed,
 * leaving every step before the failing one in effect.
 */
namespace Brivelin.PlugIns.PsiTherm
{
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Graphics2D;
    using Brivelin.CyCore.Licensing;
    using Brivelin.CyCore.PlugIn;
    using Brivelin.CyCore.Settings;
    using Brivelin.CyCore.Text;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Drawing;
    using Brivelin.DalraVel;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.IO;
    using Brivelin.PrilaZo.Win32;
    using Brivelin.PlugIns.PsiTherm.Elements;
    using Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend;
    using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
    using Brivelin.PlugIns.PsiTherm.Elements.ColorBar;
    using Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend;
    using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
    using Brivelin.PlugIns.PsiTherm.Elements.Text;
    using Brivelin.PlugIns.PsiTherm.V2D;
    using System;
    using System.Drawing;

    public partial class PsiTherm : IPlugIn, ILicenseComponent, ILicenseComponentDialog, IPsiTherm
    {		
		#region IPlugIn Members

        /// <summary>
        /// The host calls this with its plug-in host. The order of steps matters because later
        /// steps read state set earlier: the tool tree and toolbar settings depend on
        /// m_nProfessionalization as settled by the license block, and every registration made
        /// through this.plugInHost needs that field to have been assigned during event wiring.
        /// </summary>
        public void Initialize(IPlugInHost plugInHost)
        {
			// The whole method runs in one try block. LicenseExpiredException is rethrown to the
			// host. Any other exception stops initialization at the failing step, is logged, and
			// is not rethrown, so work already done stays in place and later steps never run.
			try
			{
				// The static m_plugInInstance is set before any other step. It therefore points to
				// this object even when a later step throws and the general catch swallows the
				// exception.
				PsiTherm.m_plugInInstance = this;

				// The data string is read through Application.PlugInHost, not through the
				// plugInHost parameter. The parameter is only stored in this.plugInHost further
				// down, after the document events are wired.
				m_strProfessionalization = Application.PlugInHost.GetPluginDataString(this);
				// When the host returns no data string, the value from C3D.CS.CH(1) is used
				// instead. That fallback is not upper-cased; only a string returned by the host
				// goes through ToUpper in the else branch.
				if(m_strProfessionalization == null)
				{
					m_strProfessionalization = C3D.CS.CH(1);
				}
				else
				{
					// Only the host's string is upper-cased. The substrings searched for later
					// come from C3D.CS.CH unchanged, so a match requires them to appear in that
					// upper-cased text exactly as given.
					m_strProfessionalization = m_strProfessionalization.ToUpper();
				}

				// IndexOf returns -1 when the substring is absent, so "> -1" accepts a match at
				// any position, including 0. This method only ever sets m_bIsISO to true and never
				// clears it.
				if(m_strProfessionalization.IndexOf(C3D.CS.CH(4)) > -1)
				{
					this.m_bIsISO = true;
				}

				// Register all the new elements to the document manager
				this.Init();
				// The document and view events are wired before the host reference is stored. The
				// ApplicationClosing and MDIParentTool subscriptions below depend on this.plugInHost
				// being assigned first.
				Application.DocManager.DocumentCreated += new DocumentEventHandler(this.MyPsiTherm_EndNew);
				// Each subscription uses += with no matching removal in this method. Calling
				// Initialize a second time on the same object would attach every handler twice,
				// and each event would then run its handler twice.
				Application.DocManager.DocumentBeforeWriting += new DocumentEventHandler(this.MyPsiTherm_BeginSave);
				Application.DocManager.ActiveDocumentChanged += new DocumentEventHandler(this.OnActiveDocumentChanged);
				Application.DocManager.ActiveViewChanged += new ViewEventHandler(this.MyPsiTherm_ViewActivated);
				Application.DocManager.ViewVisibilityChanged += new ViewEventHandler(this.MyPsiTherm_ViewDeactivate);
				Application.DocManager.DocumentLoaded += new DocumentEventHandler(this.OnDocumentLoaded);
				Application.DocManager.DocumentWritten += new DocumentEventHandler(this.OnDocumentWritten);
				// DocumentWriting is the only event here wired with a DocumentCancelEventHandler.
				// The other document events use DocumentEventHandler, and the two view events use
				// ViewEventHandler.
				Application.DocManager.DocumentWriting += new DocumentCancelEventHandler(this.OnDocumentWriting);
				Application.DocManager.DocumentDeserialized += new DocumentEventHandler(this.MyPsiTherm_SetFilename);
				// If any earlier step throws, this.plugInHost stays unassigned and the catch below
				// logs the error. Every later call through this.plugInHost is then skipped,
				// because the method has already left the try block.
				this.plugInHost = plugInHost;
				this.plugInHost.ApplicationClosing += new ApplicationClosingEventHandler(this.MyPsiTherm_BeginSaveVersion);
				this.plugInHost.MDIParentTool += new MDIParentToolEventHandler(this.MyPsiTherm_Toolbar);
				BaseProperties.AddingDialogPages += new AddDialogPagesEventHandler(this.MyPsiTherm_AddDialogPages);

				// Add variables to the global text variables
				TextVariableList textVariables = DrawUtil.GlobalTextVariables;
				// When GlobalTextVariables is null, all eight text variables are skipped and
				// initialization continues normally.
				if(textVariables != null)
				{
					int index = 0;
					// Each text variable pairs a C3D.CS.CH value with a resource string that
					// ResourceHelper.GetString looks up by another C3D.CS.CH value. The eight
					// pairs are added in a fixed order.
					index = textVariables.Add(new PsiThermTextVariable(C3D.CS.CH(9), ResourceHelper.GetString(C3D.CS.CH(42))));
					index = textVariables.Add(new PsiThermTextVariable(C3D.CS.CH(79), ResourceHelper.GetString(C3D.CS.CH(128))));
					index = textVariables.Add(new PsiThermTextVariable(C3D.CS.CH(163), ResourceHelper.GetString(C3D.CS.CH(196))));
					index = textVariables.Add(new PsiThermTextVariable(C3D.CS.CH(229), ResourceHelper.GetString(C3D.CS.CH(264))));
					index = textVariables.Add(new PsiThermTextVariable(C3D.CS.CH(299), ResourceHelper.GetString(C3D.CS.CH(348))));
					index = textVariables.Add(new PsiThermTextVariable(C3D.CS.CH(383), ResourceHelper.GetString(C3D.CS.CH(432))));
					index = textVariables.Add(new PsiThermTextVariable(C3D.CS.CH(467), ResourceHelper.GetString(C3D.CS.CH(516))));
					index = textVariables.Add(new PsiThermTextVariable(C3D.CS.CH(551), ResourceHelper.GetString(C3D.CS.CH(600))));
				}

				// Define the operation policy.
				#pragma warning disable 219
				C1Version version	= Application.Version;
				// Only non-demo versions run the license check. Demo versions skip it entirely, so
				// they can never raise LicenseExpiredException from this method.
				if (!version.IsDemo)
				{
					// Check whether the Dongle was initialized (and retrieve the license data).
					bool bInitSuccessful = SevLockHelper.InitializeAccess(C3D.CS.CH(635), m_PW);
					// The check passes only when IsRegistered() returns exactly 1 and HasExpired()
					// returns exactly 0. Any other combination throws, for example IsRegistered()
					// == 0, HasExpired() == 1, or a registered copy whose HasExpired() returns 2.
					if (SevLockApi.IsRegistered() != 1 || SevLockApi.HasExpired() != 0)
					{
						// This exception escapes through the dedicated catch that rethrows it. No
						// tools, menu entries, element types or properties are created after this
						// point when the license fails.
						throw new LicenseExpiredException();
					}
				}
				#pragma warning restore 219
				// In a demo version, a second substring test on the data string can switch viewer
				// mode on through Application.Version, before the viewer check below reads
				// version.IsViewer.
				if (version.IsDemo)
				{
					if (m_strProfessionalization.IndexOf(C3D.CS.CH(652)) > -1)
					{
						Application.Version.IsViewer = true;
					}
				}
				// A viewer is forced to level 2, whatever value the field held before. Otherwise a
				// negative level is clamped to 0 and any non-negative level is kept. For example,
				// -3 becomes 0, while 7 stays 7.
				if (version.IsViewer)
				{
					m_nProfessionalization = 2L;
				}
				else if (m_nProfessionalization < 0)
				{
					m_nProfessionalization = 0L;
				}

				const long MAX_ELEMENTS = 1000000; // numbers of elements in model
				const long MAX_ELEMENTS_WITH_CURVE = 25000; // max number of elements in model to choose curve function

				// Levels 2, 3 and 4 get the 25000 cap, and levels 0 and 5 get the 1000000 cap. Any
				// other value, such as 1 or 6, matches no case and leaves m_nMaxElementsInModel
				// unchanged. Since the clamp above leaves no negative value, a viewer always ends
				// up with 25000.
				switch (m_nProfessionalization)
				{
					case 2L:
					case 3L:
					case 4L: 
					{ 
						m_nMaxElementsInModel = MAX_ELEMENTS_WITH_CURVE; 
						break;
					}
					case 0L:
					case 5L:
					{ 
						m_nMaxElementsInModel = MAX_ELEMENTS; 
						break;
					}
				}
				// The first menu entry goes under MenuCategories.Optimize at
				// SubMenuCategories.Last. It runs plugInMenuEntry_Click, the same handler that the
				// build-new-model tool uses further down.
				MenuCategories mainCategory = MenuCategories.Optimize;
				SubMenuCategories newSubCategory = SubMenuCategories.Last;
				PlugInMenuEntry plugInMenuEntry1 = new PlugInMenuEntry(this, ResourceHelper.GetString(C3D.CS.CH(665)), mainCategory, newSubCategory, new MenuEntryEventHandler(this.plugInMenuEntry_Click));
				this.plugInHost.MenuAddEntry(plugInMenuEntry1);

				// Add PlugIn-Tools to new category
				this.categoryToolsData = new CategoryToolsData(new Guid(C3D.CS.CH(694)));
				// categoryToolsData collects the whole tool tree and is handed to the host by
				// CategoryAddTools only after every tool below has been attached. A GUID string
				// that new Guid cannot parse throws FormatException, which the general catch logs,
				// and that ends the rest of initialization.
				this.categoryToolsData.CategoryPlugIn = this;
				this.categoryToolsData.CategoryAndToolsImageList = m_plugInDetailsCategoryImageList;
				this.categoryToolsData.CategoryImageIndex = imgIndexProjectionTB;
				this.categoryToolsData.CategoryName = ResourceHelper.GetString(C3D.CS.CH(771));
				this.categoryToolsData.CategoryToolTipText = this.categoryToolsData.CategoryName;
				// The category list must exist before the Add calls below. Every top-level tool is
				// appended to it in order of creation, and the leaf tools go into the sub-lists of
				// their own parents.
				this.categoryToolsData.CategoryTools = new ToolsDataList();

				// Build neu Detail
				ToolsData toolDetails = new ToolsData(new Guid(C3D.CS.CH(810)));
				// This top-level detail tool has a click handler and no sub-list. Top-level tools
				// created with a SubOrHowTools list below leave the click handler to their leaf
				// tools instead.
				toolDetails.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDetails.ToolName = ResourceHelper.GetString(C3D.CS.CH(887));
				toolDetails.ToolTipText = toolDetails.ToolName;
				toolDetails.ToolImageIndex = imgIndexBuildNewDetail;
				toolDetails.ToolClickHandler = new ToolClickEventHandler(this.plugInMenuEntrySectionLibrary_Click);
				// PsiDetailElement is attached with mode 0. The two build-model tools further down
				// use the same pairing.
				toolDetails.AttachToBaseObjectType(typeof(PsiDetailElement), 0);
				this.categoryToolsData.CategoryTools.Add(toolDetails);

				// Draw Section Toolbar
				ToolsData toolDrawSectionToolbar = new ToolsData(new Guid(C3D.CS.CH(928)));
				toolDrawSectionToolbar.ToolName = ResourceHelper.GetString(C3D.CS.CH(1005));
				toolDrawSectionToolbar.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawSectionToolbar.ToolImageIndex = imgIndexDrawSectionToolbar;
				toolDrawSectionToolbar.ToolTipText = toolDrawSectionToolbar.ToolName;
				// A toolbar entry that owns a sub-list gets no click handler of its own. The leaf
				// tools added to its SubOrHowTools carry the handlers.
				toolDrawSectionToolbar.SubOrHowTools = new ToolsDataList();
				// The DRAWING_MODE value is cast to int for the second argument. BoundaryElement
				// is later attached three times, with DEFAULTMODE, DEFAULTMODE_EXTERN and
				// DEFAULTMODE_FREE, which keeps the three boundary toolbars distinct by mode.
				toolDrawSectionToolbar.AttachToBaseObjectType(typeof(SuperElementRect), (int)DRAWING_MODE.DEFAULTMODE);
				int iIndexDrawSectionToolbar = this.categoryToolsData.CategoryTools.Add(toolDrawSectionToolbar);

				// Draw 2D-Rectangle
				ToolsData toolDrawRect2D = new ToolsData(new Guid(C3D.CS.CH(1036)));
				toolDrawRect2D.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawRect2D.ToolName = ResourceHelper.GetString(C3D.CS.CH(1113));
				toolDrawRect2D.ToolTipText = toolDrawRect2D.ToolName;
				toolDrawRect2D.ToolImageIndex = imgIndexDraw2DRect;
				// MySuperTool_SetupRect is referenced through the class name, so it is a static
				// method. Most other handlers, such as plugInMenuEntry_Click, are instance
				// methods.
				toolDrawRect2D.ToolClickHandler = new ToolClickEventHandler(PsiTherm.MySuperTool_SetupRect);
				// This rectangle leaf goes into toolDrawSectionToolbar's sub-list, not into the
				// category list, so the host sees it one level below the section toolbar.
				toolDrawSectionToolbar.SubOrHowTools.Add(toolDrawRect2D);

				// Drawing polynomial
				ToolsData toolDrawPolynomial = new ToolsData(new Guid(C3D.CS.CH(1152)));
				toolDrawPolynomial.ToolName = ResourceHelper.GetString(C3D.CS.CH(1229));
				toolDrawPolynomial.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawPolynomial.ToolImageIndex = imgIndexDrawSectionToolbarPoly;
				toolDrawPolynomial.ToolTipText = toolDrawPolynomial.ToolName;
				toolDrawPolynomial.SubOrHowTools = new ToolsDataList();
				// The polygon toolbar attaches SuperElementPoly in DEFAULTMODE, the same pattern
				// as the rectangle section toolbar above.
				toolDrawPolynomial.AttachToBaseObjectType(typeof(SuperElementPoly), (int)DRAWING_MODE.DEFAULTMODE);
				int iIndexDrawSectionPolyToolbar = this.categoryToolsData.CategoryTools.Add(toolDrawPolynomial);

				// Draw 2D-Polygon
				ToolsData toolDrawPoly2D = new ToolsData(new Guid(C3D.CS.CH(1260)));
				toolDrawPoly2D.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawPoly2D.ToolName = ResourceHelper.GetString(C3D.CS.CH(1337));
				toolDrawPoly2D.ToolTipText = toolDrawPoly2D.ToolName;
				toolDrawPoly2D.ToolImageIndex = imgIndexDraw2DPoly;
				// MySuperTool_SetupPolygon is also reached through the class name, so like the
				// rectangle handler it is static.
				toolDrawPoly2D.ToolClickHandler = new ToolClickEventHandler(PsiTherm.MySuperTool_SetupPolygon);
				// This polygon leaf is placed under toolDrawPolynomial rather than in the category
				// list.
				int iIndexDraw2DPoly = toolDrawPolynomial.SubOrHowTools.Add(toolDrawPoly2D);

				// Draw CrossSection Toolbar
				ToolsData toolDrawCrossSectionToolbar = new ToolsData(new Guid(C3D.CS.CH(1376)));
				toolDrawCrossSectionToolbar.ToolName = ResourceHelper.GetString(C3D.CS.CH(1453));
				toolDrawCrossSectionToolbar.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawCrossSectionToolbar.ToolImageIndex = imgIndexDrawSectionCrossToolbar;
				toolDrawCrossSectionToolbar.ToolTipText = toolDrawCrossSectionToolbar.ToolName;
				toolDrawCrossSectionToolbar.SubOrHowTools = new ToolsDataList();
				// The cross-section toolbar attaches SuperCrossSecElement in DEFAULTMODE. Unlike
				// the other section toolbars, it stays out of the level-2 dropdown switch further
				// down.
				toolDrawCrossSectionToolbar.AttachToBaseObjectType(typeof(SuperCrossSecElement), (int)DRAWING_MODE.DEFAULTMODE);
				this.categoryToolsData.CategoryTools.Add(toolDrawCrossSectionToolbar);

				// Draw 2D-Polygon-CrossSection
				ToolsData toolDrawCrossSec2D = new ToolsData(new Guid(C3D.CS.CH(1492)));
				toolDrawCrossSec2D.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				// The leaf reuses resource key CH(1453) and imgIndexDrawSectionCrossToolbar from
				// its parent toolbar, so parent and leaf show the same name and icon.
				toolDrawCrossSec2D.ToolName = ResourceHelper.GetString(C3D.CS.CH(1453));
				toolDrawCrossSec2D.ToolTipText = toolDrawCrossSec2D.ToolName;
				toolDrawCrossSec2D.ToolImageIndex = imgIndexDrawSectionCrossToolbar;
				toolDrawCrossSec2D.ToolClickHandler = new ToolClickEventHandler(MySuperTool_SetupPSI_cross_section);
				int iIndexPair = toolDrawCrossSectionToolbar.SubOrHowTools.Add(toolDrawCrossSec2D);

				// Draw Heat Source Toolbar
				ToolsData toolDrawHeatSourceToolbar = new ToolsData(new Guid(C3D.CS.CH(1569)));
				toolDrawHeatSourceToolbar.ToolName = ResourceHelper.GetString(C3D.CS.CH(1646));
				toolDrawHeatSourceToolbar.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawHeatSourceToolbar.ToolImageIndex = imgIndexDrawHeatSourceToolbar;
				toolDrawHeatSourceToolbar.ToolTipText = toolDrawHeatSourceToolbar.ToolName;
				toolDrawHeatSourceToolbar.SubOrHowTools = new ToolsDataList();
				// The heat-source toolbar attaches HeatSourceElement in DEFAULTMODE. It is the
				// only toolbar switched to dropdown at level 4.
				toolDrawHeatSourceToolbar.AttachToBaseObjectType(typeof(HeatSourceElement), (int)DRAWING_MODE.DEFAULTMODE);
				this.categoryToolsData.CategoryTools.Add(toolDrawHeatSourceToolbar);

				// Draw 2D-Rectangle
				ToolsData toolDrawHeatSourceRect2D = new ToolsData(new Guid(C3D.CS.CH(1679)));
				toolDrawHeatSourceRect2D.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawHeatSourceRect2D.ToolName = ResourceHelper.GetString(C3D.CS.CH(1756));
				toolDrawHeatSourceRect2D.ToolTipText = toolDrawHeatSourceRect2D.ToolName;
				toolDrawHeatSourceRect2D.ToolImageIndex = imgIndexDrawHeatSourceToolbarRect;
				// Clicking this rectangle leaf under the heat-source toolbar runs the instance
				// handler MySuperTool_SetupHeatBounary.
				toolDrawHeatSourceRect2D.ToolClickHandler = new ToolClickEventHandler(MySuperTool_SetupHeatBounary);
				toolDrawHeatSourceToolbar.SubOrHowTools.Add(toolDrawHeatSourceRect2D);

				// Boundary internal
				ToolsData toolDrawBoundary = new ToolsData(new Guid(C3D.CS.CH(1791)));
				toolDrawBoundary.ToolName = ResourceHelper.GetString(C3D.CS.CH(1868));
				toolDrawBoundary.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawBoundary.ToolImageIndex = imgIndexDrawBoundaryToolbar;
				toolDrawBoundary.ToolTipText = toolDrawBoundary.ToolName;
				toolDrawBoundary.SubOrHowTools = new ToolsDataList();
				// The internal boundary toolbar attaches BoundaryElement in DEFAULTMODE. The
				// external and free toolbars attach the same type in other modes.
				toolDrawBoundary.AttachToBaseObjectType(typeof(BoundaryElement), (int)DRAWING_MODE.DEFAULTMODE);
				int iIndexDrawBoundaryToolbar = this.categoryToolsData.CategoryTools.Add(toolDrawBoundary);

				ToolsData toolDrawBoundaryPolylineInside = new ToolsData(new Guid(C3D.CS.CH(1911)));
				toolDrawBoundaryPolylineInside.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawBoundaryPolylineInside.ToolName = ResourceHelper.GetString(C3D.CS.CH(1988));
				toolDrawBoundaryPolylineInside.ToolTipText = toolDrawBoundaryPolylineInside.ToolName;
				toolDrawBoundaryPolylineInside.ToolImageIndex = imgIndexDrawPolylineInsideToolbar;
				// The polyline and spline leaves of the internal boundary run
				// button_boundaryPolygon_pressed and button_boundaryPolygon_pressed2 respectively.
				toolDrawBoundaryPolylineInside.ToolClickHandler = new ToolClickEventHandler(button_boundaryPolygon_pressed);
				int iIndexBoundaryPolylineInside = toolDrawBoundary.SubOrHowTools.Add(toolDrawBoundaryPolylineInside);

				ToolsData toolDrawBoundarySpline = new ToolsData(new Guid(C3D.CS.CH(2027)));
				toolDrawBoundarySpline.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawBoundarySpline.ToolName = ResourceHelper.GetString(C3D.CS.CH(2104));
				toolDrawBoundarySpline.ToolTipText = toolDrawBoundarySpline.ToolName;
				toolDrawBoundarySpline.ToolImageIndex = imgIndexDrawSplineInsideToolbar;
				toolDrawBoundarySpline.ToolClickHandler = new ToolClickEventHandler(button_boundaryPolygon_pressed2);
				int iIndexBoundarySplineInside = toolDrawBoundary.SubOrHowTools.Add(toolDrawBoundarySpline);

				// Boundary external
				ToolsData toolDrawBoundaryExternal = new ToolsData(new Guid(C3D.CS.CH(2139)));
				toolDrawBoundaryExternal.ToolName = ResourceHelper.GetString(C3D.CS.CH(2216));
				toolDrawBoundaryExternal.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawBoundaryExternal.ToolImageIndex = imgIndexDrawBoundaryExternalToolbar;
				toolDrawBoundaryExternal.ToolTipText = toolDrawBoundaryExternal.ToolName;
				toolDrawBoundaryExternal.SubOrHowTools = new ToolsDataList();
				// The external boundary uses DEFAULTMODE_EXTERN, so it is a separate attachment of
				// BoundaryElement from the internal toolbar.
				toolDrawBoundaryExternal.AttachToBaseObjectType(typeof(BoundaryElement), (int)DRAWING_MODE.DEFAULTMODE_EXTERN);
				int iIndexDrawBoundaryExternalToolbar = this.categoryToolsData.CategoryTools.Add(toolDrawBoundaryExternal);

				ToolsData toolDrawBoundaryPolylineExternal = new ToolsData(new Guid(C3D.CS.CH(2261)));
				toolDrawBoundaryPolylineExternal.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				// The external and free polyline leaves reuse name key CH(1988) and the internal
				// polyline image. Only their click handlers differ from the internal polyline
				// leaf.
				toolDrawBoundaryPolylineExternal.ToolName = ResourceHelper.GetString(C3D.CS.CH(1988));
				toolDrawBoundaryPolylineExternal.ToolTipText = toolDrawBoundaryPolylineExternal.ToolName;
				toolDrawBoundaryPolylineExternal.ToolImageIndex = imgIndexDrawPolylineInsideToolbar;
				toolDrawBoundaryPolylineExternal.ToolClickHandler = new ToolClickEventHandler(MySuperTool_InsertBoundaryNPoint2);
				int iIndexBoundaryPolylineExternal = toolDrawBoundaryExternal.SubOrHowTools.Add(toolDrawBoundaryPolylineExternal);

				ToolsData toolDrawBoundarySplineExternal = new ToolsData(new Guid(C3D.CS.CH(2338)));
				toolDrawBoundarySplineExternal.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				// The spline leaves of the external and free boundaries likewise reuse name key
				// CH(2104) and imgIndexDrawSplineInsideToolbar.
				toolDrawBoundarySplineExternal.ToolName = ResourceHelper.GetString(C3D.CS.CH(2104));
				toolDrawBoundarySplineExternal.ToolTipText = toolDrawBoundarySplineExternal.ToolName;
				toolDrawBoundarySplineExternal.ToolImageIndex = imgIndexDrawSplineInsideToolbar;
				// The two external leaves run MySuperTool_InsertBoundaryNPoint2 and
				// MySuperTool_InsertBoundaryNPoint9999. This is where they differ from the
				// internal boundary leaves.
				toolDrawBoundarySplineExternal.ToolClickHandler = new ToolClickEventHandler(MySuperTool_InsertBoundaryNPoint9999);
				int iIndexBoundarySplineExternal = toolDrawBoundaryExternal.SubOrHowTools.Add(toolDrawBoundarySplineExternal);

				// Boundary free
				ToolsData toolDrawBoundaryFree = new ToolsData(new Guid(C3D.CS.CH(2415)));
				toolDrawBoundaryFree.ToolName = ResourceHelper.GetString(C3D.CS.CH(2492));
				toolDrawBoundaryFree.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawBoundaryFree.ToolImageIndex = imgIndexDrawBoundaryFreeToolbar;
				toolDrawBoundaryFree.ToolTipText = toolDrawBoundaryFree.ToolName;
				toolDrawBoundaryFree.SubOrHowTools = new ToolsDataList();
				// The free boundary is the third BoundaryElement attachment and uses
				// DEFAULTMODE_FREE.
				toolDrawBoundaryFree.AttachToBaseObjectType(typeof(BoundaryElement), (int)DRAWING_MODE.DEFAULTMODE_FREE);
				int iIndexDrawBoundaryFreeToolbar = this.categoryToolsData.CategoryTools.Add(toolDrawBoundaryFree);

				ToolsData toolDrawBoundaryPolylineFree = new ToolsData(new Guid(C3D.CS.CH(2531)));
				toolDrawBoundaryPolylineFree.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawBoundaryPolylineFree.ToolName = ResourceHelper.GetString(C3D.CS.CH(1988));
				toolDrawBoundaryPolylineFree.ToolTipText = toolDrawBoundaryPolylineFree.ToolName;
				toolDrawBoundaryPolylineFree.ToolImageIndex = imgIndexDrawPolylineInsideToolbar;
				toolDrawBoundaryPolylineFree.ToolClickHandler = new ToolClickEventHandler(button_FreeboundaryPolygon_pressed);
				int iIndexBoundaryPolylineFree = toolDrawBoundaryFree.SubOrHowTools.Add(toolDrawBoundaryPolylineFree);

				ToolsData toolDrawBoundarySplineFree = new ToolsData(new Guid(C3D.CS.CH(2608)));
				toolDrawBoundarySplineFree.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawBoundarySplineFree.ToolName = ResourceHelper.GetString(C3D.CS.CH(2104));
				toolDrawBoundarySplineFree.ToolTipText = toolDrawBoundarySplineFree.ToolName;
				toolDrawBoundarySplineFree.ToolImageIndex = imgIndexDrawSplineInsideToolbar;
				toolDrawBoundarySplineFree.ToolClickHandler = new ToolClickEventHandler(button_FreeboundaryPolygon_pressed2);
				int iIndexBoundarySplineFree = toolDrawBoundaryFree.SubOrHowTools.Add(toolDrawBoundarySplineFree);

				// Draw U-Value Section Toolbar
				ToolsData toolDrawUValueSectionToolbar = new ToolsData(new Guid(C3D.CS.CH(2685)));
				toolDrawUValueSectionToolbar.ToolName = ResourceHelper.GetString(C3D.CS.CH(2762));
				toolDrawUValueSectionToolbar.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawUValueSectionToolbar.ToolImageIndex = imgIndexDrawUValueSectionToolbar;
				toolDrawUValueSectionToolbar.ToolTipText = toolDrawUValueSectionToolbar.ToolName;
				toolDrawUValueSectionToolbar.SubOrHowTools = new ToolsDataList();
				// The U-value section toolbar attaches UValueSectionElement in DEFAULTMODE and
				// holds a single rectangle leaf.
				toolDrawUValueSectionToolbar.AttachToBaseObjectType(typeof(UValueSectionElement), (int)DRAWING_MODE.DEFAULTMODE);
				int iIndexDrawUValueSectToolbar = this.categoryToolsData.CategoryTools.Add(toolDrawUValueSectionToolbar);

				// Draw 2D-Rectangle U-Value-Section
				ToolsData toolDrawUValueSectionRect2D = new ToolsData(new Guid(C3D.CS.CH(2809)));
				toolDrawUValueSectionRect2D.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawUValueSectionRect2D.ToolName = ResourceHelper.GetString(C3D.CS.CH(2886));
				toolDrawUValueSectionRect2D.ToolTipText = toolDrawUValueSectionRect2D.ToolName;
				toolDrawUValueSectionRect2D.ToolImageIndex = imgIndexDrawUValueSectionToolbarRect;
				toolDrawUValueSectionRect2D.ToolClickHandler = new ToolClickEventHandler(toolDrawUValueSectionRect2D_Click);
				int iIndexToolUValueSection = toolDrawUValueSectionToolbar.SubOrHowTools.Add(toolDrawUValueSectionRect2D);

				// Level 2 switches seven toolbar entries to dropdown: the section, polynomial,
				// heat-source, internal, external and free boundary, and U-value toolbars. The
				// cross-section toolbar and all leaf tools keep their setting.
				if(this.m_nProfessionalization == 2L)
				{
					toolDrawSectionToolbar.ToolBarSetting			= eToolBarSetting.dropdown;
					toolDrawPolynomial.ToolBarSetting				= eToolBarSetting.dropdown;
					toolDrawHeatSourceToolbar.ToolBarSetting		= eToolBarSetting.dropdown;
					toolDrawBoundary.ToolBarSetting					= eToolBarSetting.dropdown;
					toolDrawBoundaryExternal.ToolBarSetting			= eToolBarSetting.dropdown;
					toolDrawBoundaryFree.ToolBarSetting				= eToolBarSetting.dropdown;
					toolDrawUValueSectionToolbar.ToolBarSetting		= eToolBarSetting.dropdown;
				}

				// Level 4 switches only the heat-source toolbar to dropdown. Levels 0, 3 and 5
				// change none of the seven toolbars from the level-2 list.
				if(this.m_nProfessionalization == 4L)
				{
					toolDrawHeatSourceToolbar.ToolBarSetting = eToolBarSetting.dropdown;
				}

				// Build New Detailed Model
				ToolsData toolBuildNewModel = new ToolsData(new Guid(C3D.CS.CH(2927)));
				toolBuildNewModel.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolBuildNewModel.ToolName = ResourceHelper.GetString(C3D.CS.CH(3004));
				toolBuildNewModel.ToolTipText = toolBuildNewModel.ToolName;
				toolBuildNewModel.ToolImageIndex = imgIndexBuildNewDetailedModel;
				// Clicking this tool runs plugInMenuEntry_Click, the same handler as the Optimize
				// menu entry added earlier. It also attaches to PsiDetailElement with mode 0.
				toolBuildNewModel.ToolClickHandler = new ToolClickEventHandler(this.plugInMenuEntry_Click);
				toolBuildNewModel.AttachToBaseObjectType(typeof(PsiDetailElement), 0);
				int iIndexBuildNewModel = this.categoryToolsData.CategoryTools.Add(toolBuildNewModel);

				// Create a mirrored detailed model
				ToolsData toolBuildDetailModelMirrored = new ToolsData(new Guid(C3D.CS.CH(3039)));
				toolBuildDetailModelMirrored.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolBuildDetailModelMirrored.ToolName = ResourceHelper.GetString(C3D.CS.CH(3116));
				toolBuildDetailModelMirrored.ToolTipText = toolBuildDetailModelMirrored.ToolName;
				toolBuildDetailModelMirrored.ToolImageIndex = imgIndexBuildNewDetailedModelMirrored;
				// The mirrored tool runs plugInMenuEntryMirrored_Click, which the New-menu entry
				// added near the end also uses.
				toolBuildDetailModelMirrored.ToolClickHandler = new ToolClickEventHandler(this.plugInMenuEntryMirrored_Click);
				toolBuildDetailModelMirrored.AttachToBaseObjectType(typeof(PsiDetailElement), 0);
				this.categoryToolsData.CategoryTools.Add(toolBuildDetailModelMirrored);

				// Draw TemperatureLabel Toolbar
				ToolsData toolDrawTemperatureToolbar = new ToolsData(new Guid(C3D.CS.CH(3155)));
				toolDrawTemperatureToolbar.ToolName = ResourceHelper.GetString(C3D.CS.CH(3232));
				toolDrawTemperatureToolbar.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawTemperatureToolbar.ToolImageIndex = imgIndexGetTemperature;
				toolDrawTemperatureToolbar.ToolTipText = toolDrawTemperatureToolbar.ToolName;
				toolDrawTemperatureToolbar.SubOrHowTools = new ToolsDataList();
				// The temperature toolbar attaches TemperatureLabel in DEFAULTMODE. Its only leaf
				// runs button_heatTempLabel_pressed.
				toolDrawTemperatureToolbar.AttachToBaseObjectType(typeof(TemperatureLabel), (int)DRAWING_MODE.DEFAULTMODE);
				int iDrawTemperatureLabelToolbar = this.categoryToolsData.CategoryTools.Add(toolDrawTemperatureToolbar);

				ToolsData toolDrawTemperatureText = new ToolsData(new Guid(C3D.CS.CH(3285)));
				toolDrawTemperatureText.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawTemperatureText.ToolName = ResourceHelper.GetString(C3D.CS.CH(3362));
				toolDrawTemperatureText.ToolTipText = toolDrawTemperatureText.ToolName;
				toolDrawTemperatureText.ToolImageIndex = imgIndexTemperatureTB;
				toolDrawTemperatureText.ToolClickHandler = new ToolClickEventHandler(button_heatTempLabel_pressed);
				int iIndexTemperture = toolDrawTemperatureToolbar.SubOrHowTools.Add(toolDrawTemperatureText);

				// Printtemplates
				ToolsData toolPrintTemplates = new ToolsData(new Guid(C3D.CS.CH(3409)));
				toolPrintTemplates.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolPrintTemplates.ToolName = ResourceHelper.GetString(C3D.CS.CH(3486));
				toolPrintTemplates.ToolTipText = toolPrintTemplates.ToolName;
				toolPrintTemplates.ToolImageIndex = imgIndexPrintTemplateSelect;
				toolPrintTemplates.SubOrHowTools = new ToolsDataList();
				// The print-template toolbar attaches PsiPrintBoxElement. PsiPrintBoxElement is
				// registered later with a SHAPE_ONLY Filled2DProperties.
				toolPrintTemplates.AttachToBaseObjectType(typeof(PsiPrintBoxElement), (int)DRAWING_MODE.DEFAULTMODE);
				this.categoryToolsData.CategoryTools.Add(toolPrintTemplates);

				// Add Text-Cells
				ToolsData toolPrintTemplatesText = new ToolsData(new Guid(C3D.CS.CH(3527)));
				toolPrintTemplatesText.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolPrintTemplatesText.ToolName = ResourceHelper.GetString(C3D.CS.CH(3604));
				toolPrintTemplatesText.ToolTipText = toolPrintTemplatesText.ToolName;
				// The text-cell leaf borrows imgIndexDraw2DRect, the image of the 2D-rectangle
				// leaf.
				toolPrintTemplatesText.ToolImageIndex = imgIndexDraw2DRect;
				toolPrintTemplatesText.ToolClickHandler = new ToolClickEventHandler(button_heatPrintBox_pressed);
				int iIndexPrintTemplatesText = toolPrintTemplates.SubOrHowTools.Add(toolPrintTemplatesText);

				// Draw Colorbar
				ToolsData toolColorbar = new ToolsData(new Guid(C3D.CS.CH(3643)));
				// toolColorbar is the only tool in this method of type TOOLBAR_NAME; all the
				// others are HOW_TO_TOOL. It has no base object type and no click handler. It only
				// groups the color bar, material legend and boundary legend entries in its
				// sub-list.
				toolColorbar.ToolType = ToolsData.TypeOfTool.TOOLBAR_NAME;
				toolColorbar.ToolName = ResourceHelper.GetString(C3D.CS.CH(3720));
				toolColorbar.ToolTipText = toolColorbar.ToolName;
				toolColorbar.ToolImageIndex = imgIndexColorbarTB;
				toolColorbar.SubOrHowTools = new ToolsDataList();
				this.categoryToolsData.CategoryTools.Add(toolColorbar);

				// Draw Colorbar
				m_toolDrawColorbar = new ToolsData(new Guid(C3D.CS.CH(3741)));
				// This tool, like the material and boundary legend tools, is kept in a field
				// rather than a local, so the object remains reachable from the class after
				// Initialize returns.
				m_toolDrawColorbar.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				m_toolDrawColorbar.ToolName = ResourceHelper.GetString(C3D.CS.CH(3818));
				m_toolDrawColorbar.ToolTipText = m_toolDrawColorbar.ToolName;
				m_toolDrawColorbar.ToolImageIndex = imgIndexColorbarTB;
				m_toolDrawColorbar.SubOrHowTools = new ToolsDataList();
				m_toolDrawColorbar.AttachToBaseObjectType(typeof(ColorBarElement), (int)DRAWING_MODE.DEFAULTMODE);
				// The color bar nests one level deeper than most tools. toolColorbar holds
				// m_toolDrawColorbar, which in turn holds toolDrawColorbarText, the leaf with the
				// click handler.
				int iIndexDrawColorbar = toolColorbar.SubOrHowTools.Add(m_toolDrawColorbar);
				ToolsData toolDrawColorbarText = new ToolsData(new Guid(C3D.CS.CH(3857)));
				toolDrawColorbarText.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolDrawColorbarText.ToolName = ResourceHelper.GetString(C3D.CS.CH(3934));
				toolDrawColorbarText.ToolTipText = toolDrawColorbarText.ToolName;
				toolDrawColorbarText.ToolImageIndex = imgIndexColorbarTB;
				toolDrawColorbarText.ToolClickHandler = new ToolClickEventHandler(button_drawTemperatureColorBar);
				m_toolDrawColorbar.SubOrHowTools.Add(toolDrawColorbarText);

				// Levels 0, 4 and 5 keep the default toolbar setting. Every other level, including
				// 2 and 3 and any value such as 1 or 6, turns the color bar group, tool and leaf
				// into dropdowns.
				switch (m_nProfessionalization)
				{
					case 0L:
					case 4L:
					case 5L:
						break;
					default:
					{ 
						toolColorbar.ToolBarSetting		= eToolBarSetting.dropdown;
						toolDrawColorbarText.ToolBarSetting		= eToolBarSetting.dropdown;
						m_toolDrawColorbar.ToolBarSetting	= eToolBarSetting.dropdown;						
						break;
					}
				}

				// Draw Materiallegend
				m_toolMaterialLegend = new ToolsData(new Guid(C3D.CS.CH(3965)));
				m_toolMaterialLegend.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				m_toolMaterialLegend.ToolName = ResourceHelper.GetString(C3D.CS.CH(4042));
				m_toolMaterialLegend.ToolTipText = m_toolMaterialLegend.ToolName;
				m_toolMaterialLegend.ToolImageIndex = imgIndexMaterialLegend;
				m_toolMaterialLegend.SubOrHowTools = new ToolsDataList();
				m_toolMaterialLegend.AttachToBaseObjectType(typeof(MaterialLegendElement), (int)DRAWING_MODE.DEFAULTMODE);
				// The material legend tool goes into toolColorbar's sub-list next to
				// m_toolDrawColorbar, and its own sub-list holds one leaf.
				int iIndexDrawMaterialLegend = toolColorbar.SubOrHowTools.Add(m_toolMaterialLegend);
				ToolsData toolMaterialLegendText = new ToolsData(new Guid(C3D.CS.CH(4077)));
				toolMaterialLegendText.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolMaterialLegendText.ToolName = ResourceHelper.GetString(C3D.CS.CH(4154));
				// The leaf's tooltip is taken from the parent m_toolMaterialLegend's name, not
				// from the leaf's own name from CH(4154). The boundary legend leaf below follows
				// the same pattern.
				toolMaterialLegendText.ToolTipText = m_toolMaterialLegend.ToolName;
				toolMaterialLegendText.ToolImageIndex = imgIndexMaterialLegend;
				toolMaterialLegendText.ToolClickHandler = new ToolClickEventHandler(button_drawMaterialLegend);
				int iIndexDrawMaterialLegendText = m_toolMaterialLegend.SubOrHowTools.Add(toolMaterialLegendText);

				// Only levels 0 and 5 are exempt here. Level 4, which keeps the color bar as it
				// is, does get dropdowns for both the material and the boundary legend.
				switch (m_nProfessionalization)
				{
					case 0L:
					case 5L:
						break;
					default:
					{
						m_toolMaterialLegend.ToolBarSetting = eToolBarSetting.dropdown;
						toolMaterialLegendText.ToolBarSetting = eToolBarSetting.dropdown;
						break;
					}
				}

				// Draw Boundarylegend
				m_toolBoundaryLegend = new ToolsData(new Guid(C3D.CS.CH(4207)));
				m_toolBoundaryLegend.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				m_toolBoundaryLegend.ToolName = ResourceHelper.GetString(C3D.CS.CH(4284));
				m_toolBoundaryLegend.ToolTipText = m_toolBoundaryLegend.ToolName;
				m_toolBoundaryLegend.ToolImageIndex = imgIndexBoundaryLegend;
				m_toolBoundaryLegend.SubOrHowTools = new ToolsDataList();
				m_toolBoundaryLegend.AttachToBaseObjectType(typeof(BoundaryLegendElement), (int)DRAWING_MODE.DEFAULTMODE);
				// The boundary legend is the third entry in toolColorbar's sub-list, after the
				// color bar and material legend tools.
				int iIndexDrawBoundaryLegend = toolColorbar.SubOrHowTools.Add(m_toolBoundaryLegend);
				ToolsData toolBoundaryLegendText = new ToolsData(new Guid(C3D.CS.CH(4319)));
				toolBoundaryLegendText.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolBoundaryLegendText.ToolName = ResourceHelper.GetString(C3D.CS.CH(4396));
				toolBoundaryLegendText.ToolTipText = m_toolBoundaryLegend.ToolName;
				toolBoundaryLegendText.ToolImageIndex = imgIndexBoundaryLegend;
				toolBoundaryLegendText.ToolClickHandler = new ToolClickEventHandler(button_drawBoundaryLegend);
				m_toolBoundaryLegend.SubOrHowTools.Add(toolBoundaryLegendText);

				switch (m_nProfessionalization)
				{
					case 0L:
					case 5L:
						break;
					default:
					{
						m_toolBoundaryLegend.ToolBarSetting = eToolBarSetting.dropdown;
						toolBoundaryLegendText.ToolBarSetting = eToolBarSetting.dropdown;
						break;
					}
				}

				// Render FEM-Mesh
				ToolsData toolRenderMesh = null;
				Guid guid = Guid.Empty;
				// The five render tools are first built for the host's modification toolbar. The
				// same five variables are later rebuilt with different GUIDs and added to the
				// category list, so each render function appears in both places.
				toolRenderMesh = new ToolsData(new Guid(C3D.CS.CH(4449)));
				toolRenderMesh.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolRenderMesh.ToolName = ResourceHelper.GetString(C3D.CS.CH(4526));
				toolRenderMesh.ToolTipText = toolRenderMesh.ToolName;
				toolRenderMesh.ToolImageIndex = imgIndexMeshTemperaturePlot;
				toolRenderMesh.ToolClickHandler = new ToolClickEventHandler(RenderFEMMesh);
				// All five ModificationToolbarAddTool calls share the same first three arguments:
				// the CH(4567) resource string, imgIndexProjectionTB and
				// m_plugInDetailsCategoryImageList. Only the tool object differs.
				plugInHost.ModificationToolbarAddTool(ResourceHelper.GetString(C3D.CS.CH(4567)), imgIndexProjectionTB, m_plugInDetailsCategoryImageList, toolRenderMesh);

				ToolsData toolRenderTemperatureMapMesh = new ToolsData(new Guid(C3D.CS.CH(4616)));
				toolRenderTemperatureMapMesh.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolRenderTemperatureMapMesh.ToolName = ResourceHelper.GetString(C3D.CS.CH(4693));
				toolRenderTemperatureMapMesh.ToolTipText = toolRenderTemperatureMapMesh.ToolName;
				toolRenderTemperatureMapMesh.ToolImageIndex = imgIndexTemperaturePlot;
				toolRenderTemperatureMapMesh.ToolClickHandler = new ToolClickEventHandler(RenderTemperatureMap);
				plugInHost.ModificationToolbarAddTool(ResourceHelper.GetString(C3D.CS.CH(4567)), imgIndexProjectionTB, m_plugInDetailsCategoryImageList, toolRenderTemperatureMapMesh);

				ToolsData toolRenderHeatflowColorbar = new ToolsData(new Guid(C3D.CS.CH(4734)));
				toolRenderHeatflowColorbar.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolRenderHeatflowColorbar.ToolName = ResourceHelper.GetString(C3D.CS.CH(4811));
				toolRenderHeatflowColorbar.ToolTipText = toolRenderHeatflowColorbar.ToolName;
				toolRenderHeatflowColorbar.ToolImageIndex = imgIndexHeatflowColorbar;
				toolRenderHeatflowColorbar.ToolClickHandler = new ToolClickEventHandler(RenderHeat);
				plugInHost.ModificationToolbarAddTool(ResourceHelper.GetString(C3D.CS.CH(4567)), imgIndexProjectionTB, m_plugInDetailsCategoryImageList, toolRenderHeatflowColorbar);

				ToolsData toolRenderHorizAverageValue = new ToolsData(new Guid(C3D.CS.CH(4852)));
				toolRenderHorizAverageValue.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolRenderHorizAverageValue.ToolName = ResourceHelper.GetString(C3D.CS.CH(4929));
				toolRenderHorizAverageValue.ToolTipText = toolRenderHorizAverageValue.ToolName;
				toolRenderHorizAverageValue.ToolImageIndex = imgIndexRenderTool;
				toolRenderHorizAverageValue.ToolClickHandler = new ToolClickEventHandler(renderHorizAverageValue);
				plugInHost.ModificationToolbarAddTool(ResourceHelper.GetString(C3D.CS.CH(4567)), imgIndexProjectionTB, m_plugInDetailsCategoryImageList, toolRenderHorizAverageValue);

				ToolsData toolNewRenderValue = new ToolsData(new Guid(C3D.CS.CH(4964)));
				toolNewRenderValue.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolNewRenderValue.ToolName = ResourceHelper.GetString(C3D.CS.CH(5041));
				toolNewRenderValue.ToolTipText = toolNewRenderValue.ToolName;
				toolNewRenderValue.ToolImageIndex = imgIndexRenderWordIconTool;
				toolNewRenderValue.ToolClickHandler = new ToolClickEventHandler(SaveRenderValues);
				plugInHost.ModificationToolbarAddTool(ResourceHelper.GetString(C3D.CS.CH(4567)), imgIndexProjectionTB, m_plugInDetailsCategoryImageList, toolNewRenderValue);

				// At this point the variables still refer to the modification-toolbar instances,
				// so this switch affects only those. Levels 0, 4 and 5 leave them unchanged.
				switch (m_nProfessionalization)
				{
					case 0L:
					case 4L:
					case 5L:
						break;
					default:
					{
						toolRenderMesh.ToolBarSetting							= eToolBarSetting.dropdown;
						toolRenderTemperatureMapMesh.ToolBarSetting				= eToolBarSetting.dropdown;
						toolRenderHeatflowColorbar.ToolBarSetting				= eToolBarSetting.dropdown;
						toolNewRenderValue.ToolBarSetting						= eToolBarSetting.dropdown;
						toolRenderHorizAverageValue.ToolBarSetting				= eToolBarSetting.dropdown;
						break;
					}
				}

				ToolsData toolPlanView = new ToolsData(new Guid(C3D.CS.CH(5082)));
				toolPlanView.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				// The name is taken directly from C3D.CS.CH(0), without going through
				// ResourceHelper. The tool has a null click handler and no base object type.
				toolPlanView.ToolName = C3D.CS.CH(0);
				toolPlanView.ToolTipText = toolPlanView.ToolName;
				toolPlanView.ToolImageIndex = imgIndexBuildNewDetailedModelModel;
				toolPlanView.ToolClickHandler = null;
				int iIndexInRoomPrint = this.categoryToolsData.CategoryTools.Add(toolPlanView);

				// Reassigning toolRenderMesh and the next four variables means the later dropdown
				// switch touches only these category-list tools. The modification-toolbar tools
				// were already adjusted by the switch above.
				toolRenderMesh = new ToolsData(new Guid(C3D.CS.CH(5159)));
				toolRenderMesh.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolRenderMesh.ToolName = ResourceHelper.GetString(C3D.CS.CH(4526));
				toolRenderMesh.ToolTipText = toolRenderMesh.ToolName;
				toolRenderMesh.ToolImageIndex = imgIndexMeshTemperaturePlot;
				toolRenderMesh.ToolClickHandler = new ToolClickEventHandler(RenderFEMMesh);
				// The category-list copies keep the same names, images and handlers as the
				// modification-toolbar tools. Only the GUIDs differ, for example CH(5159) here
				// instead of CH(4449).
				int iIndexRenderFEMMesh = this.categoryToolsData.CategoryTools.Add(toolRenderMesh);

				toolRenderTemperatureMapMesh = new ToolsData(new Guid(C3D.CS.CH(5236)));
				toolRenderTemperatureMapMesh.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolRenderTemperatureMapMesh.ToolName = ResourceHelper.GetString(C3D.CS.CH(4693));
				toolRenderTemperatureMapMesh.ToolTipText = toolRenderTemperatureMapMesh.ToolName;
				toolRenderTemperatureMapMesh.ToolImageIndex = imgIndexTemperaturePlot;
				toolRenderTemperatureMapMesh.ToolClickHandler = new ToolClickEventHandler(RenderTemperatureMap);
				int iIndexRenderTemperatureMap = this.categoryToolsData.CategoryTools.Add(toolRenderTemperatureMapMesh);

				toolRenderHeatflowColorbar = new ToolsData(new Guid(C3D.CS.CH(5313)));
				toolRenderHeatflowColorbar.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolRenderHeatflowColorbar.ToolName = ResourceHelper.GetString(C3D.CS.CH(4811));
				toolRenderHeatflowColorbar.ToolTipText = toolRenderHeatflowColorbar.ToolName;
				toolRenderHeatflowColorbar.ToolImageIndex = imgIndexHeatflowColorbar;
				toolRenderHeatflowColorbar.ToolClickHandler = new ToolClickEventHandler(RenderHeat);
				int iIndexRenderHeat = this.categoryToolsData.CategoryTools.Add(toolRenderHeatflowColorbar);

				toolRenderHorizAverageValue = new ToolsData(new Guid(C3D.CS.CH(5390)));
				toolRenderHorizAverageValue.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolRenderHorizAverageValue.ToolName = ResourceHelper.GetString(C3D.CS.CH(4929));
				toolRenderHorizAverageValue.ToolTipText = toolRenderHorizAverageValue.ToolName;
				toolRenderHorizAverageValue.ToolImageIndex = imgIndexRenderTool;
				toolRenderHorizAverageValue.ToolClickHandler = new ToolClickEventHandler(renderHorizAverageValue);
				int iIndexRenderHorizAverageValue = this.categoryToolsData.CategoryTools.Add(toolRenderHorizAverageValue);

				toolNewRenderValue = new ToolsData(new Guid(C3D.CS.CH(5467)));
				toolNewRenderValue.ToolType = ToolsData.TypeOfTool.HOW_TO_TOOL;
				toolNewRenderValue.ToolName = ResourceHelper.GetString(C3D.CS.CH(5041));
				toolNewRenderValue.ToolTipText = toolNewRenderValue.ToolName;
				toolNewRenderValue.ToolImageIndex = imgIndexRenderWordIconTool;
				toolNewRenderValue.ToolClickHandler = new ToolClickEventHandler(SaveRenderValues);
				int iIndexSaveRenderValues = this.categoryToolsData.CategoryTools.Add(toolNewRenderValue);

				// This switch uses the same exemption set as the modification-toolbar switch:
				// levels 0, 4 and 5.
				switch (m_nProfessionalization)
				{
					case 0L:
					case 4L:
					case 5L:
						break;
					default:
					{
						toolRenderMesh.ToolBarSetting = eToolBarSetting.dropdown;
						toolRenderTemperatureMapMesh.ToolBarSetting = eToolBarSetting.dropdown;
						toolRenderHeatflowColorbar.ToolBarSetting = eToolBarSetting.dropdown;
						toolNewRenderValue.ToolBarSetting = eToolBarSetting.dropdown;
						toolRenderHorizAverageValue.ToolBarSetting = eToolBarSetting.dropdown;
						break;
					}
				}

				// The category name from CH(771), also used as the tool category name above,
				// groups all eighteen element types registered in the calls that follow.
				string categoryName = ResourceHelper.GetString(C3D.CS.CH(771)); // name of Product-Level-Category
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(PsiDetailElement), ResourceHelper.GetString(C3D.CS.CH(5544)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(PsiNetElement), ResourceHelper.GetString(C3D.CS.CH(5577)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(PsiColorElement), ResourceHelper.GetString(C3D.CS.CH(5622)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(PsiIsoElement), ResourceHelper.GetString(C3D.CS.CH(5671)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(HeatFlowColorElement), ResourceHelper.GetString(C3D.CS.CH(5716)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(HeatFlowIsoElement), ResourceHelper.GetString(C3D.CS.CH(5775)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(HeatFlowArrowElement), ResourceHelper.GetString(C3D.CS.CH(5830)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(SuperElementPoly), ResourceHelper.GetString(C3D.CS.CH(5889)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(SuperCrossSecElement), ResourceHelper.GetString(C3D.CS.CH(5932)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(HeatSourceElement), ResourceHelper.GetString(C3D.CS.CH(5977)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(BoundaryElement), ResourceHelper.GetString(C3D.CS.CH(6016)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(UValueSectionElement), ResourceHelper.GetString(C3D.CS.CH(6051)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(PsiPrintBoxElement), ResourceHelper.GetString(C3D.CS.CH(6110)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(TemperatureLabel), ResourceHelper.GetString(C3D.CS.CH(6165)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(ColorBarElement), ResourceHelper.GetString(C3D.CS.CH(6230)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(MaterialLegendElement), ResourceHelper.GetString(C3D.CS.CH(6265)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(BoundaryLegendElement), ResourceHelper.GetString(C3D.CS.CH(6312)));
				this.plugInHost.RegisterBaseObjectType(categoryName, typeof(PsiModuleSymbol), ResourceHelper.GetString(C3D.CS.CH(6359)));

				// Register standard default style properties
				PsiDetailProperties splProps = new PsiDetailProperties(typeof(PsiDetailElement), (int)0);
				// PsiDetailElement first receives a PsiDetailProperties with kind 0, and then a
				// Filled2DProperties for the same type and kind. Several element types here follow
				// this pattern of one specific property object plus generic shape or fill objects.
				this.plugInHost.RegisterBasePropertiesObject(splProps);

				Color colorStandard = System.Drawing.Color.LightGray;
				Color colorStandard2 = Color.Black;
				Filled2DProperties detailFilledProps = new Filled2DProperties(typeof(PsiDetailElement), (int)0, Filled2DType.LINES_ONLY);
				detailFilledProps.FillProps.FillStyle = Brivelin.CyGUI.Drawing.FillStyle.Solid;
				// FromArgb(100, r, g, b) keeps LightGray's RGB of 211, 211, 211 with alpha 100 of
				// 255, which is about 39 percent opacity.
				detailFilledProps.FillProps.FillColor = Color.FromArgb(100, colorStandard.R, colorStandard.G, colorStandard.B);
				detailFilledProps.LineProps.Width = 0.18f;
				detailFilledProps.LineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Solid;
				// FromArgb(255, Black) yields black with full alpha, so the outline is opaque
				// while the fill above is translucent.
				detailFilledProps.LineProps.LineColor = Color.FromArgb(255, colorStandard2);
				detailFilledProps.WithScaling = false;
				this.plugInHost.RegisterBasePropertiesObject(detailFilledProps);

				// Register rect homogene section default style properties
				SuperElementBaseProperties detailElementHomogenousProps = new SuperElementBaseProperties(typeof(SuperElementRect), (int)0);
				colorStandard = Color.OrangeRed;
				colorStandard2 = Color.OrangeRed;
				// The rectangle section registers SuperElementBaseProperties with no fill settings
				// and an INSIDE_FILLED Filled2DProperties with no colors. This differs from the
				// polygon and cross-section types below, which set a solid translucent fill.
				this.plugInHost.RegisterBasePropertiesObject(detailElementHomogenousProps);
				detailFilledProps = new Filled2DProperties(typeof(SuperElementRect), (int)0, Filled2DType.INSIDE_FILLED);
				detailFilledProps.WithScaling = false;
				this.plugInHost.RegisterBasePropertiesObject(detailFilledProps);

				// Register poly homogene section default style properties
				colorStandard = Color.YellowGreen;
				colorStandard2 = Color.YellowGreen;
				detailElementHomogenousProps = new SuperElementBaseProperties(typeof(SuperElementPoly), (int)0);
				// For the polygon, INSIDE_FILLED is set on the SuperElementBaseProperties, while
				// its separate Filled2DProperties is LINES_ONLY.
				detailElementHomogenousProps.Filled2DType = Filled2DType.INSIDE_FILLED;

				detailElementHomogenousProps.FillProps.FillStyle = Brivelin.CyGUI.Drawing.FillStyle.Solid;
				// Alpha 80 with YellowGreen's RGB of 154, 205, 50 gives about 31 percent opacity.
				// The cross-section type below uses the same value.
				detailElementHomogenousProps.FillProps.FillColor = Color.FromArgb(80, colorStandard.R, colorStandard.G, colorStandard.B);
				this.plugInHost.RegisterBasePropertiesObject(detailElementHomogenousProps);
				detailFilledProps = new Filled2DProperties(typeof(SuperElementPoly), (int)0, Filled2DType.LINES_ONLY);
				detailFilledProps.WithScaling = false;
				this.plugInHost.RegisterBasePropertiesObject(detailFilledProps);

				// Register crosssection homogene section default style properties
				colorStandard = Color.YellowGreen;
				colorStandard2 = Color.YellowGreen;
				// The cross-section type repeats the polygon setup with the same colors and fill,
				// and then also receives a Shape2DProperties.
				detailElementHomogenousProps = new SuperElementBaseProperties(typeof(SuperCrossSecElement), (int)0);
				detailElementHomogenousProps.Filled2DType = Filled2DType.INSIDE_FILLED;

				detailElementHomogenousProps.FillProps.FillStyle = Brivelin.CyGUI.Drawing.FillStyle.Solid;
				detailElementHomogenousProps.FillProps.FillColor = Color.FromArgb(80, colorStandard.R, colorStandard.G, colorStandard.B);
				this.plugInHost.RegisterBasePropertiesObject(detailElementHomogenousProps);
				detailFilledProps = new Filled2DProperties(typeof(SuperCrossSecElement), (int)0, Filled2DType.LINES_ONLY);
				detailFilledProps.WithScaling = false;
				this.plugInHost.RegisterBasePropertiesObject(detailFilledProps);

				// Besides SuperCrossSecElement, only HeatSourceElement below also gets a
				// Shape2DProperties.
				Shape2DProperties shlineProps = new Shape2DProperties(typeof(SuperCrossSecElement), (int)0);
				this.plugInHost.RegisterBasePropertiesObject(shlineProps);

				// Register heatsource default style properties
				HeatSourceProperties detailElementHeatSourceProps = new HeatSourceProperties(typeof(HeatSourceElement), (int)0);
				this.plugInHost.RegisterBasePropertiesObject(detailElementHeatSourceProps);

				// Register heatsource shape default style properties
				Shape2DProperties shapeProps = new Shape2DProperties(typeof(HeatSourceElement), (int)0);
				this.plugInHost.RegisterBasePropertiesObject(shapeProps);

				// Register inside-boundary default style properties
				int iBoundaryKind = (int)BoundaryKind.BOUNDARY_INSIDE;
				// Boundaries pass their BoundaryKind as the second argument instead of 0.
				// BoundaryElement therefore gets three separate pairs of property objects, one per
				// kind: inside is orange dashed at 0.25, outside blue dashed at 0.5, and free
				// black dash-dot at 0.5.
				BoundaryPropertries detailElementBoundaryProps = new BoundaryPropertries(typeof(BoundaryElement), iBoundaryKind, BoundaryType.inside);
				this.plugInHost.RegisterBasePropertiesObject(detailElementBoundaryProps);
				Filled2DProperties detailBoundaryFilledProps = new Filled2DProperties(typeof(BoundaryElement), iBoundaryKind, Filled2DType.LINES_ONLY);
				detailBoundaryFilledProps.LineProps.LineColor = Color.Orange;
				detailBoundaryFilledProps.LineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Dash;
				detailBoundaryFilledProps.LineProps.Width = 0.25f;
				detailBoundaryFilledProps.WithScaling = false;
				this.plugInHost.RegisterBasePropertiesObject(detailBoundaryFilledProps);

				// Register outside-boundary default style properties
				iBoundaryKind = (int)BoundaryKind.BOUNDARY_OUTSIDE;
				// The outside kind pairs BoundaryKind.BOUNDARY_OUTSIDE with BoundaryType.outside,
				// matching the DEFAULTMODE_EXTERN tool attachment above.
				detailElementBoundaryProps = new BoundaryPropertries(typeof(BoundaryElement), iBoundaryKind, BoundaryType.outside);
				this.plugInHost.RegisterBasePropertiesObject(detailElementBoundaryProps);
				detailBoundaryFilledProps = new Filled2DProperties(typeof(BoundaryElement), iBoundaryKind, Filled2DType.LINES_ONLY);
				detailBoundaryFilledProps.LineProps.LineColor = Color.Blue;
				detailBoundaryFilledProps.LineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.Dash;
				detailBoundaryFilledProps.LineProps.Width = 0.5f;
				detailBoundaryFilledProps.WithScaling = false;
				this.plugInHost.RegisterBasePropertiesObject(detailBoundaryFilledProps);

				// Register free-boundary default style properties
				iBoundaryKind = (int)BoundaryKind.BOUNDARY_FREE;
				// The free kind pairs BoundaryKind.BOUNDARY_FREE with BoundaryType.free, matching
				// the DEFAULTMODE_FREE tool attachment above.
				detailElementBoundaryProps = new BoundaryPropertries(typeof(BoundaryElement), iBoundaryKind, BoundaryType.free);
				this.plugInHost.RegisterBasePropertiesObject(detailElementBoundaryProps);
				detailBoundaryFilledProps = new Filled2DProperties(typeof(BoundaryElement), iBoundaryKind, Filled2DType.LINES_ONLY);
				detailBoundaryFilledProps.LineProps.LineColor = Color.Black;
				detailBoundaryFilledProps.LineProps.PenStyle = Brivelin.CyGUI.Drawing.PenStyle.DashDot;
				detailBoundaryFilledProps.LineProps.Width = 0.5f;
				detailBoundaryFilledProps.WithScaling = false;
				this.plugInHost.RegisterBasePropertiesObject(detailBoundaryFilledProps);

				// Register U-Value section default style properties
				UValueSectionProperties detailElementUValueSectionProperties = new UValueSectionProperties(typeof(UValueSectionElement), (int)0);
				detailElementUValueSectionProperties.FillProps.FillStyle = Brivelin.CyGUI.Drawing.FillStyle.Solid;
				// The U-value section is filled solid white.
				detailElementUValueSectionProperties.FillProps.FillColor = Color.White;
				this.plugInHost.RegisterBasePropertiesObject(detailElementUValueSectionProperties);

				// register modulesymbol default style properties
				PsiModuleProperties moduleProperties = new PsiModuleProperties(typeof(PsiModuleSymbol), (int)0);
				this.plugInHost.RegisterBasePropertiesObject(moduleProperties);

				// Register temperature label default style properties
				TemperatureLabelProperties temperatureLabelProperties = new TemperatureLabelProperties();
				// TemperatureLabelProperties is the only property object here built without type
				// and kind arguments. The TextProperties next to it names TemperatureLabel with
				// kind 0.
				this.plugInHost.RegisterBasePropertiesObject(temperatureLabelProperties);
				TextProperties temperatureLabelTextProps = new TextProperties(typeof(TemperatureLabel), (int)0);
				// TemperatureLabel text gets a world height of 2.5. No other text size is set in
				// this method.
				temperatureLabelTextProps.TextData.WorldHeight = 2.5;
				this.plugInHost.RegisterBasePropertiesObject(temperatureLabelTextProps);

				// PrintBox default style
				Filled2DProperties printBoxProperties = new Filled2DProperties(typeof(PsiPrintBoxElement), 0, Filled2DType.INSIDE_FILLED);
				printBoxProperties.FillProps.FillStyle = Brivelin.CyGUI.Drawing.FillStyle.Solid;
				printBoxProperties.FillProps.FillColor = Color.Silver;
				// This overrides the INSIDE_FILLED passed to the constructor, so the print box is
				// registered with SHAPE_ONLY, and the solid silver fill set above stays on the
				// object.
				printBoxProperties.Filled2DType = Filled2DType.SHAPE_ONLY;
				printBoxProperties.WithScaling = false;
				this.plugInHost.RegisterBasePropertiesObject(printBoxProperties);

				// Colorbar default style
				ColorBarProperties colorBarProperties = new ColorBarProperties(typeof(ColorBarElement), (int)0);
				this.plugInHost.RegisterBasePropertiesObject(colorBarProperties);

				// MaterialLegend default style
				MaterialLegendProperties materialLegendProps = new MaterialLegendProperties(typeof(MaterialLegendElement), (int)0);
				this.plugInHost.RegisterBasePropertiesObject(materialLegendProps);

				// BoundaryLegend default style
				BoundaryLegendProperties boundaryLegendProps = new BoundaryLegendProperties(typeof(BoundaryLegendElement), (int)0);
				this.plugInHost.RegisterBasePropertiesObject(boundaryLegendProps);

				// Registre Module Filetype for IO-Manager
				IORegister ioRegisterModule = new IORegister(Brivelin.PlugIns.PsiTherm.Resources.Strings.strModuleBB2FileDescription);
				// The module register takes over the loaders already registered for
				// CyFileType.ModuleSymbol in IOManager.IORegistry, and adds its own default path
				// and format strings.
				ioRegisterModule.Loaders.AddRange(IOManager.IORegistry[CyFileType.ModuleSymbol].Loaders);
				// The default path comes from PsiModuleSymbol.GetPath with the reference
				// calculation type.
				int iIndexModulePath = ioRegisterModule.DefaultPaths.AddPath(PsiModuleSymbol.GetPath(ePsiThermModuleCalcType.reference));
				ioRegisterModule.UpdateSupportedFileTypes();
				ioRegisterModule.FileDetailsFormat = Brivelin.PlugIns.PsiTherm.Resources.Strings.strModuleBB2Format;
				ioRegisterModule.UnknownFormat = Brivelin.PlugIns.PsiTherm.Resources.Strings.strModuleBB2Unknown;
				// The index returned by IORegistry.Add is kept in the field m_iOIdModuleSymbol, so
				// the position of this register is still known after Initialize returns.
				m_iOIdModuleSymbol = IOManager.IORegistry.Add(ioRegisterModule);

				// This Project-menu entry runs plugInMenuEntrySectionLibrary_Click, the same
				// handler as the detail tool that is first in the category list.
				PlugInMenuEntry plugInMenuEntry2 = new PlugInMenuEntry(this, ResourceHelper.GetString(C3D.CS.CH(6390)), MenuCategories.Project, SubMenuCategories.PsiThermUserdefSectionLibrary, new MenuEntryEventHandler(this.plugInMenuEntrySectionLibrary_Click));
				this.plugInHost.MenuAddEntry(plugInMenuEntry2);
				// This New-menu entry runs plugInMenuEntryMirrored_Click, the same handler as the
				// mirrored build-model tool.
				PlugInMenuEntry plugInMenuEntry3 = new PlugInMenuEntry(this, ResourceHelper.GetString(C3D.CS.CH(6435)), MenuCategories.New, SubMenuCategories.New2, new MenuEntryEventHandler(this.plugInMenuEntryMirrored_Click));
				this.plugInHost.MenuAddEntry(plugInMenuEntry3);

				// Register the category to Brivelin.
				this.plugInHost.CategoryAddTools(this.categoryToolsData);

				// Add Psi template
				ProjectStartCategorie psiStartCategorie = new ProjectStartCategorie(ResourceHelper.GetString(C3D.CS.CH(6482)), 20, true);
				// The PsiTherm start category is always added, whatever the level. The two module
				// start categories below depend on the level.
				psiStartCategorie.projectStartCategorieEventHandler += new Brivelin.CyCore.PlugIn.ProjectStartCategorieEventHandler(this.StartPsiTherm);
				this.plugInHost.AddProjectStartCategorie(psiStartCategorie);

				// These checks read m_nProfessionalizationLevel, a separate field from
				// m_nProfessionalization settled above. A value of 6 adds both the
				// reference-module and the real-geometry start categories, 5 adds only the
				// real-geometry one, and 4 or less adds neither.
				if (m_nProfessionalizationLevel > 5L)
				{
					ProjectStartCategorie psiStartCategorieBB2 = new ProjectStartCategorie(Brivelin.PlugIns.PsiTherm.Resources.Strings.strModuleTypBB2, 20, true);
					psiStartCategorieBB2.projectStartCategorieEventHandler += new Brivelin.CyCore.PlugIn.ProjectStartCategorieEventHandler(this.StartModuleReference);
					this.plugInHost.AddProjectStartCategorie(psiStartCategorieBB2);
				}

				if (m_nProfessionalizationLevel > 4L)
				{
					ProjectStartCategorie psiStartCategoriePH = new ProjectStartCategorie(Brivelin.PlugIns.PsiTherm.Resources.Strings.strModuleTypOwn, 20, true);
					psiStartCategoriePH.projectStartCategorieEventHandler += new Brivelin.CyCore.PlugIn.ProjectStartCategorieEventHandler(this.StartModuleRealGeometry);
					this.plugInHost.AddProjectStartCategorie(psiStartCategoriePH);
				}

				// Load some resources
				this.CheckDirectoriesAndPath();

				// The boundary table is created and loaded from XML last. If that fails, the catch
				// logs it after every registration above has already taken effect.
				m_U4108Table = new Boundary4108Table();
				m_U4108Table.LoadFromXML();
			}
			catch (LicenseExpiredException)
			{
				// A bare throw keeps the original stack trace of the license exception for the
				// caller.
				throw;
			}
			catch (Exception e)
			{
                // Only the stack trace is logged, not the message or the exception type. The
                // exception is not rethrown, so Initialize returns normally to the host.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
        }

		#endregion
	}
}
