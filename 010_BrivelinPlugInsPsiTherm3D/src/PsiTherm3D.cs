/*
 * Sets up the PsiTherm3D plug-in inside its host when Initialize is called. It stores the host and
 * reads the plug-in's serial string, then hooks the host's document, view, print, context-menu,
 * property-dialog and line-style events to handlers of this class and adds text variables to the
 * global list. Next it runs the license check and registers the plug-in's element types and their
 * property sets under one category name. It then builds a tree of tool groups and tools whose
 * click handlers are methods of this class, and hands that tree to the host along with menu
 * entries and a project-start entry. Three small helpers create the ToolsData nodes for plain
 * tools, groups and separators.
 */
using System;
using System.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Licensing;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Printing;
using Brivelin.CyGUI.Drawing;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.CyCore.Collections;

namespace Brivelin.PlugIns.PsiTherm3D
{
	/// <summary>
	/// Definition of our PsiTherm3D - PlugIn
	/// </summary>
	public partial class PsiTherm3D : IPlugIn, ILicenseComponent, ILicenseComponentDialog
	{
		#region IPlugIn Member

		/// <summary>
		/// The steps run in a fixed order inside one try block: host and events first, then text
		/// variables, license check, type and property registration, tools and menus, and finally
		/// the boundary table. A LicenseExpiredException is passed on to the caller. Any other
		/// exception is logged and swallowed, so the method returns normally with only the steps
		/// before the failure done.
		/// </summary>
		public void Initialize(IPlugInHost plugInHost)
		{
			try
			{
				#region part 1

				// Stored first, because the MDIParentTool subscription below goes through this
				// field rather than through the parameter.
				this._plugInHost = plugInHost;

				// The stored data is read through the global Application.PlugInHost, not the
				// parameter. The explicit cast throws InvalidCastException if the host returns a
				// non-null object that is not a string.
				this._sernum = (string) Application.PlugInHost.GetPluginDataString(this);
				// When nothing was stored for this plug-in, the serial falls back to the literal
				// "DEMO", so _sernum is not null after this step.
				if (null == this._sernum)
					this._sernum = "DEMO";


			
				// generate our Category
				this.CreationCategorie();

				// action if new MDIParent is open
				this._plugInHost.MDIParentTool += new MDIParentToolEventHandler(this.ToolClick);

				// action vor printing
				Application.PrintDocument.OnBeforePrintView += new PrintDocument.OnPrintViewEventHandler(this.OnBeforePrintView);
				((System.Drawing.Printing.PrintDocument)Application.PrintDocument).BeginPrint += new System.Drawing.Printing.PrintEventHandler(OnBeginPrint);
			
				// if the Printing Window is open wie restore our current category
				Application.DocManager.ActiveViewChanged += new ViewEventHandler(this.ActivatedView);

				// The handler is named for a new document but is attached to
				// ActiveDocumentChanged, so it runs whenever the active document switches.
				Application.DocManager.ActiveDocumentChanged += new DocumentEventHandler(this.Document_New);

				// the plug-in's document-closed handler (an IPlugIn member of another version)
				Application.DocManager.DocumentClosed += new DocumentEventHandler(this.ClosedDocument);

				// if the ActiveWindow has Changed
				Application.DocManager.ViewCreated += new ViewEventHandler(this.ViewIndexChanged);

				// find out if a transform-tool will clicked
				Document.CallTransformTool += new TransformEventHandler(this.TransformElements);

				// open contextmenu events
				Document.CompleteContextMenu += new CompleteContextMenuEventHandler(this.RestoreCurrentCategorieImageList);

				// Writing and closing are hooked with the DocumentCancelEventHandler delegate,
				// while loaded and written use the plain DocumentEventHandler. Writing and written
				// bracket a save.
				Application.DocManager.DocumentWriting +=new DocumentCancelEventHandler(this.OnDocumentWriting);
			
				Application.DocManager.DocumentLoaded +=new DocumentEventHandler(this.OnDocumentLoaded);

				Application.DocManager.DocumentWritten += new DocumentEventHandler(this.OnDocumentWritten);

				Application.DocManager.DocumentClosing +=new DocumentCancelEventHandler(this.OnDocumentClosing);

				// create a PropertyDialog
				BaseProperties.AddingDialogPages += new CyGUI.Base.AddDialogPagesEventHandler(this.OnAddDialogPages);

				// Line-style changes from the AECPlus event source are routed to
				// LimitedQuantity_RenderingObject.
				AECPlus.AECEvents.OnLineStyleChange += new AECPlus.AECEvents.OnLineStyleChangeEventHandler(this.LimitedQuantity_RenderingObject);
				#endregion



				#region Variables
				// Suffix characters appended to the "%3D1" prefix to form the keys of the first
				// two text variables. The two keys differ only in this last character.
				const string smallCap = "ʴd";
				const string subZero = "₀";

				#endregion

				#region TextVariableList

				// The global list may be null. In that case no text variables are added and no
				// error is raised.
				TextVariableList textVariableList = DrawUtil.GlobalTextVariables;

				//if global text variable list already exists add our variables to the list
				if (null != textVariableList)
				{

					// Each entry pairs a key with a display name read from the resources. The last
					// six entries take both the key and the resource name from A.CLL.L lookups.
					textVariableList.Add(new V2D.PsiTherm3DTextVariable("%3D1" + smallCap, ResourceHelper.GetString("PsiTherm3D.TextVariableNameTotalCuttingModulus")));

					textVariableList.Add(new V2D.PsiTherm3DTextVariable("%3D1" + subZero, ResourceHelper.GetString("PsiTherm3D.TextVariableNameTotalContourModulus")));

					textVariableList.Add(new V2D.PsiTherm3DTextVariable(A.CLL.L(166), ResourceHelper.GetString(A.CLL.L(203))));

					textVariableList.Add(new V2D.PsiTherm3DTextVariable(A.CLL.L(236), ResourceHelper.GetString(A.CLL.L(275))));

					textVariableList.Add(new V2D.PsiTherm3DTextVariable(A.CLL.L(310), ResourceHelper.GetString(A.CLL.L(363))));

					textVariableList.Add(new V2D.PsiTherm3DTextVariable(A.CLL.L(398), ResourceHelper.GetString(A.CLL.L(451))));

					textVariableList.Add(new V2D.PsiTherm3DTextVariable(A.CLL.L(486), ResourceHelper.GetString(A.CLL.L(539))));

					textVariableList.Add(new V2D.PsiTherm3DTextVariable(A.CLL.L(574), ResourceHelper.GetString(A.CLL.L(627))));

				}

				#endregion

				#region license protection

				// The lock check runs only when the application is not a demo. In demo mode the
				// only step is clamping a negative tm to zero.
				if (!Application.Version.IsDemo)
				{
					// get FileAccess from LockCode
					SevLockHelper.InitializeAccess("LOCK_CODE_PLACEHOLDER", LR);

					// To pass, IsRegistered must return exactly 1 and HasExpired exactly 0. Any
					// other return value of either call counts as failure.
					if (SevLockApi.IsRegistered() != 1 || SevLockApi.HasExpired() != 0)
					{
						// The catch below rethrows this exception type, so a failed license aborts
						// Initialize and reaches the host. The event subscriptions made above are
						// already in place at this point.
						throw new LicenseExpiredException();
					}
				}
				else	// start demomode
				{
					// restore demotime
					if (tm < 0)
						tm = 0;
				}
				#endregion

				//Register custom object type
				string psidetail = ResourceHelper.GetString("PsiTherm3D.PsiDetail3DElementDataType");
				// All seventeen types are registered under the same localized category string,
				// each with its own localized display name. The same string becomes the tool
				// category name below.
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.PsiDetail3DElement), ResourceHelper.GetString("PsiTherm3D.TypeNameDetail"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.Superelements.SuperBarElement), ResourceHelper.GetString("PsiTherm3D.TypeNameSuperBar"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.Superelements.SuperSlabElement), ResourceHelper.GetString("PsiTherm3D.DefaultData3D.TypeSuperSlab"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.PsiCollisionElement), ResourceHelper.GetString("PsiTherm3D.TypeNameIntersectionRest"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.Superelements.GuideRoofElement), ResourceHelper.GetString("PsiTherm3D.GuideRooflementDataType"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.Boundarys.BoundarySlabElement), ResourceHelper.GetString("PsiTherm3D.TypeNameBoundarySlab"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.Boundarys.BoundaryAreaElement), ResourceHelper.GetString("PsiTherm3D.TypeNameBoundaryArea"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.UValue.UValueAreaElement), ResourceHelper.GetString("PsiTherm3D.TypeNameUValueArea"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.Text.TemperatureLabel), ResourceHelper.GetString("PsiTherm3D.TypeTemperatureText"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.PsiPrintBoxElement), ResourceHelper.GetString("PsiTherm3D.TypeName3DPsiPrintBox"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.PsiNetElement), ResourceHelper.GetString("PsiTherm3D.TypeName3DPsiPrintNet"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.PsiColorElement), ResourceHelper.GetString("PsiTherm3D.TypeName3DPsiColorFill"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.PsiIsoElement), ResourceHelper.GetString("PsiTherm3D.TypeName3DPsiIso"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.ColorBar.ColorBar3DElement), ResourceHelper.GetString("PsiTherm3D.TypeNameColorBar"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Views.SectionViewElement3D), ResourceHelper.GetString("PsiTherm3D.TypeName3DPsiSectionView"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.MaterialLegend.MaterialLegend3DElement), ResourceHelper.GetString("PsiTherm3D.MaterialLegendTitle"));
				plugInHost.RegisterBaseObjectType(psidetail, typeof(Elements3D.BoundaryLegend.BoundaryLegend3DElement), ResourceHelper.GetString("PsiTherm3D.BoundaryLegendTitle"));

		
				#region register Properties

				//Registration of standard detail

				try
				{
					// This block has its own try, so a failure while creating or registering the
					// detail properties is only logged and the remaining registrations still run.
					// The registrations after it have no such guard and fall to the outer catch.
					PsiDetail3DProperties psiDetail = new PsiDetail3DProperties();
					plugInHost.RegisterBasePropertiesObject(psiDetail);
				}
				catch (Exception e)
				{
					Logging.Log(this,e.StackTrace, LoggingType.Exeption);
				}
				
				// Super bars get two property objects for the same type and index 0: the generic
				// super-element set and the bar set from DortaRo.Elements.
				Elements3D.Superelements.SuperElement3DProperties SuperProps = new Elements3D.Superelements.SuperElement3DProperties(typeof(Elements3D.Superelements.SuperBarElement),0);
				plugInHost.RegisterBasePropertiesObject(SuperProps);

				DortaRo.Elements.BarElements.BarBaseProperties barProps = new DortaRo.Elements.BarElements.BarBaseProperties(typeof(Elements3D.Superelements.SuperBarElement),  0, true);
				plugInHost.RegisterBasePropertiesObject(barProps);



				// Super slabs follow the same pattern: a generic set at index 0, then slab sets at
				// indices 0 and 1.
				Elements3D.Superelements.SuperElement3DProperties SuperSlabProps = new Elements3D.Superelements.SuperElement3DProperties(typeof(Elements3D.Superelements.SuperSlabElement),  0);
				plugInHost.RegisterBasePropertiesObject(SuperSlabProps);

				Elements3D.Superelements.SuperSlabProperties SlabProps = new Elements3D.Superelements.SuperSlabProperties(typeof(Elements3D.Superelements.SuperSlabElement),  0, true);
				plugInHost.RegisterBasePropertiesObject(SlabProps);

				// SlabProps is reused. The index-0 object was registered on the line before, so
				// replacing the variable here does not drop it.
				SlabProps = new Elements3D.Superelements.SuperSlabProperties(typeof(Elements3D.Superelements.SuperSlabElement), 1,true);

				plugInHost.RegisterBasePropertiesObject(SlabProps);


				// bT is the index shared by each pair below: 0 goes with BoundaryType.inside, 1
				// with outside and 2 with free. The inside, outside and free tool groups further
				// down attach to BoundarySlabElement with the same 0, 1 and 2.
				int bT = 0;
				Elements3D.Boundarys.BoundaryPropertries3D BSlabPropsAutoInside = new Elements3D.Boundarys.BoundaryPropertries3D(typeof(Elements3D.Boundarys.BoundarySlabElement), bT,  BoundaryType.inside);
				plugInHost.RegisterBasePropertiesObject(BSlabPropsAutoInside);


				Elements3D.Boundarys.BoundarySlabProperties BSlabPropsInside = new Elements3D.Boundarys.BoundarySlabProperties(typeof(Elements3D.Boundarys.BoundarySlabElement), bT,  true);
				plugInHost.RegisterBasePropertiesObject(BSlabPropsInside);

				// Second pair: index 1 with BoundaryType.outside, registered the same way as the
				// inside pair.
				bT = 1;
				Elements3D.Boundarys.BoundaryPropertries3D BSlabPropsAutoOutside = new Elements3D.Boundarys.BoundaryPropertries3D(typeof(Elements3D.Boundarys.BoundarySlabElement), bT,  BoundaryType.outside);
				plugInHost.RegisterBasePropertiesObject(BSlabPropsAutoOutside);


				Elements3D.Boundarys.BoundarySlabProperties BSlabPropsOutside = new Elements3D.Boundarys.BoundarySlabProperties(typeof(Elements3D.Boundarys.BoundarySlabElement), bT,  true);
				plugInHost.RegisterBasePropertiesObject(BSlabPropsOutside);



				// Third pair: index 2 with BoundaryType.free.
				bT = 2;
				Elements3D.Boundarys.BoundaryPropertries3D BSlabPropsInsideFree = new Elements3D.Boundarys.BoundaryPropertries3D(typeof(Elements3D.Boundarys.BoundarySlabElement), bT,  BoundaryType.free);
				plugInHost.RegisterBasePropertiesObject(BSlabPropsInsideFree);


				Elements3D.Boundarys.BoundarySlabProperties BSlabPropsFree = new Elements3D.Boundarys.BoundarySlabProperties(typeof(Elements3D.Boundarys.BoundarySlabElement), bT,  true);
				plugInHost.RegisterBasePropertiesObject(BSlabPropsFree);

				// Boundary areas get sets at indices 0, 1 and 2, the same numbers as the slab
				// boundaries, although no BoundaryType is passed here.
				Elements3D.Boundarys.BoundaryAreaProperties BAreaProps = new Elements3D.Boundarys.BoundaryAreaProperties(typeof(Elements3D.Boundarys.BoundaryAreaElement),0,  true);
				plugInHost.RegisterBasePropertiesObject(BAreaProps);

				BAreaProps = new Elements3D.Boundarys.BoundaryAreaProperties(typeof(Elements3D.Boundarys.BoundaryAreaElement),1,  true);
				plugInHost.RegisterBasePropertiesObject(BAreaProps);

				BAreaProps = new Elements3D.Boundarys.BoundaryAreaProperties(typeof(Elements3D.Boundarys.BoundaryAreaElement), 2, true);
				plugInHost.RegisterBasePropertiesObject(BAreaProps);

				// U-value areas have a single set at index 0.
				Elements3D.UValue.UValueAreaProperties UAreaProps = new Elements3D.UValue.UValueAreaProperties(typeof(Elements3D.UValue.UValueAreaElement), 0, true);
				plugInHost.RegisterBasePropertiesObject(UAreaProps);


				// Guide roofs get three sets, indices 0 to 2, built with the two-argument
				// constructor and reassigned to the same variable after each registration.
				Elements3D.Superelements.GuideRoofProperties GRoofPropsPreDef = new Elements3D.Superelements.GuideRoofProperties(typeof(Elements3D.Superelements.GuideRoofElement),  0);
				plugInHost.RegisterBasePropertiesObject(GRoofPropsPreDef);

				GRoofPropsPreDef = new Elements3D.Superelements.GuideRoofProperties(typeof(Elements3D.Superelements.GuideRoofElement),  1);
				plugInHost.RegisterBasePropertiesObject(GRoofPropsPreDef);

				GRoofPropsPreDef = new Elements3D.Superelements.GuideRoofProperties(typeof(Elements3D.Superelements.GuideRoofElement), 2);
				plugInHost.RegisterBasePropertiesObject(GRoofPropsPreDef);

				// register properties for TemperatureLabel-Dialog
				Elements3D.Text.TemperatureLabelProperties TemperatureLabelProperties = new Elements3D.Text.TemperatureLabelProperties();
				// The temperature label gets two registrations: this dialog set, built without a
				// type argument, and the generic text set below.
				plugInHost.RegisterBasePropertiesObject(TemperatureLabelProperties);

				CyCore.Text.TextProperties TextProps = new CyCore.Text.TextProperties(typeof(Elements3D.Text.TemperatureLabel),  0);
				// WorldHeight is set before registering, so the registered text set already
				// carries the height 2.5.
				TextProps.TextData.WorldHeight = 2.5;

				plugInHost.RegisterBasePropertiesObject(TextProps);

				//register properties for own colorbar
				Elements3D.ColorBar.ColorBar3DProperties colorBarProps = new Elements3D.ColorBar.ColorBar3DProperties(typeof(Elements3D.ColorBar.ColorBar3DElement),  0);
				plugInHost.RegisterBasePropertiesObject(colorBarProps);

			
				//Fill Properties for custom Legend
				Elements3D.MaterialLegend.MaterialLegend3DProperties MaterialLegendProps = new Elements3D.MaterialLegend.MaterialLegend3DProperties(typeof(Elements3D.MaterialLegend.MaterialLegend3DElement), 0);
				// Both legends use their own property types at index 0.
				plugInHost.RegisterBasePropertiesObject(MaterialLegendProps);

				//Fill Properties for custom Legend
				Elements3D.BoundaryLegend.BoundaryLegend3DProperties BoundaryLegendProps = new Elements3D.BoundaryLegend.BoundaryLegend3DProperties(typeof(Elements3D.BoundaryLegend.BoundaryLegend3DElement),  0);
				plugInHost.RegisterBasePropertiesObject(BoundaryLegendProps);


				Filled2DProperties printBoxProperties;
				// The constructor is given Filled2DType.Rectangle, but the type is switched to
				// Polygon below. A solid silver fill is set and WithScaling turned off, all before
				// the object is registered.
				printBoxProperties = 
					new Filled2DProperties(typeof(Elements3D.PsiPrintBoxElement), 0, Filled2DType.Rectangle);
				printBoxProperties.FillProps.FillStyle = FillStyle.Solid;
				printBoxProperties.FillProps.FillColor = Color.Silver;
				printBoxProperties.Filled2DType = Filled2DType.Polygon;
				printBoxProperties.WithScaling = false;
				plugInHost.RegisterBasePropertiesObject(printBoxProperties);

				#endregion

				#region menu and category

				// Help menu entry whose caption comes from a resource key returned by A.CLL.L.
				// Clicking it runs HelpTopics.
				PlugInMenuEntry psiThermMenuEntry = new PlugInMenuEntry(this, ResourceHelper.GetString(A.CLL.L(1453)), MenuCategories.Help, SubMenuCategories.HelpPlugIn, new MenuEntryEventHandler(this.HelpTopics));
				plugInHost.MenuAddEntry(psiThermMenuEntry);

				// our category with all tools
				CategorieData = new CategoryToolsData(new Guid(A.CLL.L(1482)));
				// CategorieData is a field, so handlers that run later see the same category. Its
				// name and tooltip are the category string used for type registration above.
				CategorieData.CategoryPlugIn = this;
				CategorieData.CategoryAndToolsImageList = CategorieImageList;
				CategorieData.CategoryImageIndex = CategorieImageIndex;
				CategorieData.CategoryName = psidetail;
				CategorieData.CategoryToolTipText = CategorieData.CategoryName;
				// Most groups below sit one level under the category with their tools one level
				// deeper. The legend group nests one more level of groups.
				CategorieData.CategoryTools = new ToolsDataList();

				// super slab tools
				ToolsData superSlabTools = CreateToolsGroup(A.CLL.L(1559), A.CLL.L(1636), SuperSlabImageIndex);
				// AttachToBaseObjectType links the group to the super slab element type and index
				// 0, the pair registered with property sets above.
				superSlabTools.AttachToBaseObjectType(typeof(Elements3D.Superelements.SuperSlabElement), 0);
				CategorieData.CategoryTools.Add(superSlabTools);
				// The four slab tools go into the group's own SubOrHowTools list, not into the
				// category list.
				superSlabTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(1679), A.CLL.L(1756), SuperSlabTool1ImageIndex, new ToolClickEventHandler(this.OnSuperSlabRect)));
				superSlabTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(1785), A.CLL.L(1862), SuperSlabTool2ImageIndex, new ToolClickEventHandler(this.OnSuperSlabRectOnPlane)));
				superSlabTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(1891), A.CLL.L(1968), SuperSlabTool3ImageIndex, new ToolClickEventHandler(this.OnSuperSlabPoly)));
				superSlabTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(2007), A.CLL.L(2084), SuperSlabTool4ImageIndex, new ToolClickEventHandler(this.OnSuperSlabPolyOnPlane)));

				// super bar tools
				ToolsData superBarTools = CreateToolsGroup(A.CLL.L(2123), A.CLL.L(2200), SuperBarImageIndex);
				superBarTools.AttachToBaseObjectType(typeof(Elements3D.Superelements.SuperBarElement), 0);
				CategorieData.CategoryTools.Add(superBarTools);
				superBarTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(2241), A.CLL.L(2318), SuperBarTool1ImageIndex, new ToolClickEventHandler(this.OnAddBarTool)));
				superBarTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(2341), A.CLL.L(2418), SuperBarTool2ImageIndex, new ToolClickEventHandler(this.OnSuperBarPlane2P)));

				// guide roof tools
				ToolsData guideRoofTools = CreateToolsGroup(A.CLL.L(2451), A.CLL.L(2528), GuideRoofImageIndex);
				guideRoofTools.AttachToBaseObjectType(typeof(Elements3D.Superelements.GuideRoofElement), 0);
				CategorieData.CategoryTools.Add(guideRoofTools);
				guideRoofTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(2565), A.CLL.L(2642), GuideRoofTool1ImageIndex, new ToolClickEventHandler(this.OnRoofSingle)));
				guideRoofTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(2675), A.CLL.L(2752), GuideRoofTool2ImageIndex, new ToolClickEventHandler(this.OnRoofHipRafter)));
				guideRoofTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(2791), A.CLL.L(2868), GuideRoofTool3ImageIndex, new ToolClickEventHandler(this.OnRoofValleyRafter)));

				// boundary tools inside
				ToolsData boundaryInsideTools = CreateToolsGroup(A.CLL.L(2913), A.CLL.L(2990), BoundaryInsideImageIndex);
				// Index 0 here matches the BoundaryType.inside property pair registered with bT =
				// 0.
				boundaryInsideTools.AttachToBaseObjectType(typeof(Elements3D.Boundarys.BoundarySlabElement), 0);
				CategorieData.CategoryTools.Add(boundaryInsideTools);
				boundaryInsideTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(3033), A.CLL.L(3110), BoundaryTool1ImageIndex, new ToolClickEventHandler(this.OnBoundaryAreaRectInside)));
				boundaryInsideTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(3157), A.CLL.L(3234), BoundaryTool2ImageIndex, new ToolClickEventHandler(this.OnBoundaryAreaPolyInside)));
				boundaryInsideTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(3281), A.CLL.L(3358), BoundaryTool3ImageIndex, new ToolClickEventHandler(this.OnBoundarySlabRectInside)));
				boundaryInsideTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(3407), A.CLL.L(3484), BoundaryTool4ImageIndex, new ToolClickEventHandler(this.OnBoundarySlabPolyInside)));

				// boundary tools outside
				ToolsData boundaryOutsideTools = CreateToolsGroup(A.CLL.L(3533), A.CLL.L(3610), BoundaryOutsideImageIndex);
				// The outside and free groups differ from the inside group only in the index
				// passed here, 1 and 2, plus their GUIDs and handlers.
				boundaryOutsideTools.AttachToBaseObjectType(typeof(Elements3D.Boundarys.BoundarySlabElement), 1);
				CategorieData.CategoryTools.Add(boundaryOutsideTools);
				// These tools have their own GUIDs but reuse the name keys and image indices of
				// the matching inside tools. As a result, all three boundary groups show the same
				// four tool names and images.
				boundaryOutsideTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(3655), A.CLL.L(3110), BoundaryTool1ImageIndex, new ToolClickEventHandler(this.OnBoundaryAreaRectOutside)));
				boundaryOutsideTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(3732), A.CLL.L(3234), BoundaryTool2ImageIndex, new ToolClickEventHandler(this.OnBoundaryAreaPolyOutside)));
				boundaryOutsideTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(3809), A.CLL.L(3358), BoundaryTool3ImageIndex, new ToolClickEventHandler(this.OnBoundarySlabRectOutside)));
				boundaryOutsideTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(3886), A.CLL.L(3484), BoundaryTool4ImageIndex, new ToolClickEventHandler(this.OnBoundarySlabPolyOutside)));

				// boundary tools free
				ToolsData boundaryFreeTools = CreateToolsGroup(A.CLL.L(3963), A.CLL.L(4040), BoundaryFreeImageIndex);
				boundaryFreeTools.AttachToBaseObjectType(typeof(Elements3D.Boundarys.BoundarySlabElement), 2);
				CategorieData.CategoryTools.Add(boundaryFreeTools);
				boundaryFreeTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(4079), A.CLL.L(3110), BoundaryTool1ImageIndex, new ToolClickEventHandler(this.OnBoundaryAreaRectFree)));
				boundaryFreeTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(4156), A.CLL.L(3234), BoundaryTool2ImageIndex, new ToolClickEventHandler(this.OnBoundaryAreaPolyFree)));
				boundaryFreeTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(4233), A.CLL.L(3358), BoundaryTool3ImageIndex, new ToolClickEventHandler(this.OnBoundarySlabRectFree)));
				boundaryFreeTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(4310), A.CLL.L(3484), BoundaryTool4ImageIndex, new ToolClickEventHandler(this.OnBoundarySlabPolyFree)));

				// U-value area tools
				ToolsData uValueAreaTools = CreateToolsGroup(A.CLL.L(4387), A.CLL.L(4464), UValueAreaImageIndex);
				uValueAreaTools.AttachToBaseObjectType(typeof(Elements3D.UValue.UValueAreaElement), 0);
				CategorieData.CategoryTools.Add(uValueAreaTools);
				uValueAreaTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(4507), A.CLL.L(4584), UValueAreaTool1ImageIndex, new ToolClickEventHandler(this.OnUValueAreaRect)));
				uValueAreaTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(4625), A.CLL.L(4702), UValueAreaTool2ImageIndex, new ToolClickEventHandler(this.OnUValueAreaPoly)));

				// detail tools
				ToolsData separator = CreateToolsSeparator(A.CLL.L(4743));
				CategorieData.CategoryTools.Add(separator);
				// The separator and detail tools added to DetailToolsList are the same ToolsData
				// objects that sit in the category.
				DetailToolsList.Add(separator);

				// The three detail tools attach to PsiDetail3DElement at index 0 and reuse the
				// detailTool variable. Each is added to both lists before the variable is
				// reassigned.
				ToolsData detailTool = CreateToolsData(A.CLL.L(4820), A.CLL.L(4897), DetailTool1ImageIndex, new ToolClickEventHandler(this.GenerateFemNet_OnToolClicked));
				detailTool.AttachToBaseObjectType(typeof(Elements3D.PsiDetail3DElement), 0);
				CategorieData.CategoryTools.Add(detailTool);
				DetailToolsList.Add(detailTool);

				detailTool = CreateToolsData(A.CLL.L(4932), A.CLL.L(5009), DetailTool2ImageIndex, new ToolClickEventHandler(this.OnCalculateHeatFlow));
				detailTool.AttachToBaseObjectType(typeof(Elements3D.PsiDetail3DElement), 0);
				CategorieData.CategoryTools.Add(detailTool);
				DetailToolsList.Add(detailTool);

				detailTool = CreateToolsData(A.CLL.L(5048), A.CLL.L(5125), DetailTool3ImageIndex, new ToolClickEventHandler(this.CallChiTool_OnToolClicked));
				detailTool.AttachToBaseObjectType(typeof(Elements3D.PsiDetail3DElement), 0);
				CategorieData.CategoryTools.Add(detailTool);
				DetailToolsList.Add(detailTool);

				// The section-view tool is added to the category only. It is not in
				// DetailToolsList and is attached to no element type.
				CategorieData.CategoryTools.Add(CreateToolsData(A.CLL.L(5180), A.CLL.L(5257), DetailTool4ImageIndex, new ToolClickEventHandler(this.CallSectionViewTool_OnToolClicked)));

				// The extra-tools group and its single tool use the same name key, so both show
				// the same text.
				ToolsData extraTools = CreateToolsGroup(A.CLL.L(5314), A.CLL.L(5391), ExtraToolsImageIndex);
				CategorieData.CategoryTools.Add(extraTools);
				extraTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(5432), A.CLL.L(5391), ExtraToolImageIndex, new ToolClickEventHandler(this.CallSectionHidrophDiffusionTool_OnToolClicked)));

				// print tools
				separator = CreateToolsSeparator(A.CLL.L(5509));
				CategorieData.CategoryTools.Add(separator);
				// PrintToolsList gets this separator, the temperature-label group, the print-box
				// group and its inner tool, the colour-bar tool and the legend group. The material
				// and boundary legend groups are reachable only as children of legendTools.
				PrintToolsList.Add(separator);

				ToolsData temperatureLabelTools = CreateToolsGroup(A.CLL.L(5586), A.CLL.L(5663), TemperatureLabelImageIndex);
				temperatureLabelTools.AttachToBaseObjectType(typeof(Elements3D.Text.TemperatureLabel), 0);
				CategorieData.CategoryTools.Add(temperatureLabelTools);
				PrintToolsList.Add(temperatureLabelTools);
				temperatureLabelTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(5720), A.CLL.L(5797), TemperatureLabelToolImageIndex, new ToolClickEventHandler(Plot2DTemperatureLabelTool_OnToolClicked)));

				ToolsData printBoxTools = CreateToolsGroup(A.CLL.L(5848), A.CLL.L(5925), PrintBoxImageIndex);
				printBoxTools.AttachToBaseObjectType(typeof(Elements3D.PsiPrintBoxElement), 0);
				// The print-box group goes into PrintToolsList before the category. Its inner tool
				// is added to the list as well as to the group.
				PrintToolsList.Add(printBoxTools);
				CategorieData.CategoryTools.Add(printBoxTools);
				ToolsData printBoxTool = CreateToolsData(A.CLL.L(5966), A.CLL.L(6043), PrintBoxToolImageIndex, new ToolClickEventHandler(PrintBoxTool_OnToolClicked));
				PrintToolsList.Add(printBoxTool);
				printBoxTools.SubOrHowTools.Add(printBoxTool);

				// colorbar and legends
				ToolsData legendTools = CreateToolsGroup(A.CLL.L(6082), A.CLL.L(6159), ColorBarImageIndex);
				// The ToolType set to Tool by CreateToolsGroup is changed to Standard for this
				// group only. It attaches to no element type and holds three further groups.
				legendTools.ToolType = ToolsData.TypeOfTool.Standard;
				CategorieData.CategoryTools.Add(legendTools);

				// The colour-bar group uses the same image index as its parent legend group and
				// its own tool. The group itself is not added to PrintToolsList, only its tool.
				ToolsData colorBarTools = CreateToolsGroup(A.CLL.L(6180), A.CLL.L(6257), ColorBarImageIndex);
				colorBarTools.AttachToBaseObjectType(typeof(Elements3D.ColorBar.ColorBar3DElement), 0);
				legendTools.SubOrHowTools.Add(colorBarTools);
				ToolsData colorBarTool = CreateToolsData(A.CLL.L(6292), A.CLL.L(6369), ColorBarImageIndex, new ToolClickEventHandler(Plot2DFactorUTool_OnToolClicked));
				PrintToolsList.Add(colorBarTool);
				colorBarTools.SubOrHowTools.Add(colorBarTool);

				ToolsData materialLegendTools = CreateToolsGroup(A.CLL.L(6400), A.CLL.L(6477), MaterialLegendImageIndex);
				materialLegendTools.AttachToBaseObjectType(typeof(Elements3D.MaterialLegend.MaterialLegend3DElement), 0);
				legendTools.SubOrHowTools.Add(materialLegendTools);
				materialLegendTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(6512), A.CLL.L(6589), MaterialLegendImageIndex, new ToolClickEventHandler(Plot2DHeatFlowTool_OnToolClicked)));

				ToolsData boundaryLegendTools = CreateToolsGroup(A.CLL.L(6642), A.CLL.L(6719), BoundaryLegendImageIndex);
				boundaryLegendTools.AttachToBaseObjectType(typeof(Elements3D.BoundaryLegend.BoundaryLegend3DElement), 0);
				legendTools.SubOrHowTools.Add(boundaryLegendTools);
				boundaryLegendTools.SubOrHowTools.Add(CreateToolsData(A.CLL.L(6754), A.CLL.L(6831), BoundaryLegendImageIndex, new ToolClickEventHandler(Plot2DTemperatureTool_OnToolClicked)));
				PrintToolsList.Add(legendTools);

				// This last separator is added to the category only, not to either tool list.
				separator = CreateToolsSeparator(A.CLL.L(6884));
				CategorieData.CategoryTools.Add(separator);

				// further tool groups
				ToolsData toolGroup1 = CreateToolsGroup(A.CLL.L(6961), A.CLL.L(7038), ToolGroup1ImageIndex);
				// None of the three further groups is attached to an element type, unlike the
				// element groups above.
				CategorieData.CategoryTools.Add(toolGroup1);
				toolGroup1.SubOrHowTools.Add(CreateToolsData(A.CLL.L(7069), A.CLL.L(7146), ToolGroup1Tool1ImageIndex, new ToolClickEventHandler(this.OnBarTrimMode1)));
				toolGroup1.SubOrHowTools.Add(CreateToolsData(A.CLL.L(7177), A.CLL.L(7254), ToolGroup1Tool2ImageIndex, new ToolClickEventHandler(this.OnBarTrimMode2)));
				toolGroup1.SubOrHowTools.Add(CreateToolsData(A.CLL.L(7287), A.CLL.L(7364), ToolGroup1Tool3ImageIndex, new ToolClickEventHandler(this.OnElementCutMode1)));
				toolGroup1.SubOrHowTools.Add(CreateToolsData(A.CLL.L(7393), A.CLL.L(7470), ToolGroup1Tool4ImageIndex, new ToolClickEventHandler(this.OnElementCutMode2)));
				toolGroup1.SubOrHowTools.Add(CreateToolsData(A.CLL.L(7501), A.CLL.L(7578), ToolGroup1Tool5ImageIndex, new ToolClickEventHandler(this.OnDiffSolids)));

				ToolsData toolGroup2 = CreateToolsGroup(A.CLL.L(7609), A.CLL.L(7686), ToolGroup2ImageIndex);
				CategorieData.CategoryTools.Add(toolGroup2);
				toolGroup2.SubOrHowTools.Add(CreateToolsData(A.CLL.L(7727), A.CLL.L(7804), ToolGroup2Tool1ImageIndex, new ToolClickEventHandler(this.OnMoveXYZ)));
				toolGroup2.SubOrHowTools.Add(CreateToolsData(A.CLL.L(7831), A.CLL.L(7908), ToolGroup2Tool2ImageIndex, new ToolClickEventHandler(this.OnMoveInPlane)));
				toolGroup2.SubOrHowTools.Add(CreateToolsData(A.CLL.L(7937), A.CLL.L(8014), ToolGroup2Tool3ImageIndex, new ToolClickEventHandler(this.OnRotatePlane)));

				ToolsData toolGroup3 = CreateToolsGroup(A.CLL.L(8047), A.CLL.L(8124), ToolGroup3ImageIndex);
				CategorieData.CategoryTools.Add(toolGroup3);
				toolGroup3.SubOrHowTools.Add(CreateToolsData(A.CLL.L(8155), A.CLL.L(8232), ToolGroup3Tool1ImageIndex, new ToolClickEventHandler(this.OnCopyXYZ)));

				// Two more menu entries go into the File and Extras plug-in submenus and run
				// ImportSlabs and PrintPlannerReport.
				PlugInMenuEntry fileMenuEntry = new PlugInMenuEntry(this, ResourceHelper.GetString(A.CLL.L(8259)), MenuCategories.File, SubMenuCategories.FilePlugIn, new MenuEntryEventHandler(this.ImportSlabs));
				plugInHost.MenuAddEntry(fileMenuEntry);

				PlugInMenuEntry extrasMenuEntry = new PlugInMenuEntry(this, ResourceHelper.GetString(A.CLL.L(8304)), MenuCategories.Extras, SubMenuCategories.ExtrasPlugIn, new MenuEntryEventHandler(this.PrintPlannerReport));
				plugInHost.MenuAddEntry(extrasMenuEntry);

				#endregion

				// The category is handed to the host only after every group and tool has been
				// added to CategorieData.CategoryTools.
				plugInHost.CategoryAddTools(CategorieData);


				// start-tab-webpage
				ProjectStartCategorie projectStartCategorie = new ProjectStartCategorie(ResourceHelper.GetString("PsiTherm3D.ProjectStartCategorieTitelLabel"), 20, true);

				// RunProjectStartCategory is attached to the entry before the entry is passed to
				// the host.
				projectStartCategorie.projectStartCategorieEventHandler+=new ProjectStartCategorieEventHandler(this.RunProjectStartCategory);

				plugInHost.AddProjectStartCategorie(projectStartCategorie);

				// during start of application open a table file
				CallOpeningOFBoundaryProject();

				// call boundary-user-table
				boundary4108Table = new Elements3D.Boundarys.Boundary4108Table3D();
				// The boundary table is created and loaded last and kept in a field. If loading
				// throws, the outer catch logs it after all tools and menus are already
				// registered.
				boundary4108Table.LoadFromXML();
			}
			catch (LicenseExpiredException e)
			{
				// Only the license failure leaves this method as an exception.
				throw e;
			}
			catch (Exception e)
			{
				// Any other failure is logged with its stack trace and not rethrown, so the host
				// sees Initialize return normally even when later steps were skipped.
				Logging.Log(this, e.StackTrace, LoggingType.Exeption);
			}
		}

		#endregion

		/// <summary>
		/// Creates a tool which runs the given handler when clicked.
		/// </summary>
		private static ToolsData CreateToolsData(string guid, string nameKey, int imageIndex, ToolClickEventHandler clickHandler)
		{
			// new Guid throws a FormatException for a string that is not a valid GUID. When called
			// from Initialize, that exception ends up in the outer catch.
			ToolsData tool = new ToolsData(new Guid(guid));
			tool.ToolType = ToolsData.TypeOfTool.Tool;
			// The name is looked up from resources, and the tooltip is set to the same text.
			tool.ToolName = ResourceHelper.GetString(nameKey);
			tool.ToolTipText = tool.ToolName;
			tool.ToolImageIndex = imageIndex;
			tool.ToolClickHandler = clickHandler;
			return tool;
		}

		/// <summary>
		/// Creates a tool holding a list of sub tools.
		/// </summary>
		private static ToolsData CreateToolsGroup(string guid, string nameKey, int imageIndex)
		{
			// A group gets no click handler. It gets a fresh, empty SubOrHowTools list that
			// callers fill with Add.
			ToolsData group = new ToolsData(new Guid(guid));
			group.ToolName = ResourceHelper.GetString(nameKey);
			group.ToolType = ToolsData.TypeOfTool.Tool;
			group.ToolImageIndex = imageIndex;
			group.ToolTipText = group.ToolName;
			group.SubOrHowTools = new ToolsDataList();
			return group;
		}

		/// <summary>
		/// Creates an empty tool used as separator.
		/// </summary>
		private ToolsData CreateToolsSeparator(string guid)
		{
			// A separator has an empty name and tooltip and a null click handler, but its ToolType
			// is still Tool.
			ToolsData separator = new ToolsData(new Guid(guid));
			separator.ToolType = ToolsData.TypeOfTool.Tool;
			separator.ToolName = "";
			separator.ToolTipText = separator.ToolName;
			// SeparatorImageIndex is the only image index in these helpers that is not passed in
			// by the caller.
			separator.ToolImageIndex = SeparatorImageIndex;
			separator.ToolClickHandler = null;
			return separator;
		}
	}
}
