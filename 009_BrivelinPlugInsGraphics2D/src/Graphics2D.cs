/*
 * Adds a 2D drawing plug-in to the host. Initialize fills a shared image list with icons, then
 * builds one category of popup tools for points, lines, circles, rectangles, ellipses, arcs,
 * polygons, images and insulation. Each menu entry points at a click handler that pushes a new
 * drawing tool onto the active document's tool stack. For each base object type, Initialize
 * registers a properties object, and a static handler on BaseProperties.AddingDialogPages later
 * turns those objects into dialog pages based on the sender's runtime type. Initialize also adds
 * one tool to the modification toolbar, sets toolbar visibility, registers option controls and a
 * project start category whose handler builds a graphics view. The icon indices are static and are
 * only valid after InitImageList has run, so InitImageList comes first in Initialize.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Settings = Brivelin.CyCore.Settings;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.Graphics2D.Cursors;
using Brivelin.PlugIns.Graphics2D.Tools;

namespace Brivelin.PlugIns.Graphics2D
{
	public class Graphics2D : IPlugIn
	{
		#region Class-variables

		/// <summary>
		/// Positions of icons in the shared imageList. InitImageList assigns them in the order it
		/// adds the bitmaps, and Initialize reads them afterwards. They are static, so every
		/// instance shares them, and each Initialize run overwrites them. Until InitImageList has
		/// run, all of them are 0.
		/// </summary>
		private static int iMenuIndexSet;
		private static int iMenuIndexSetPoint;
		private static int iMenuIndexSetPencilPoint;
		private static int iMenuIndexSetLine;
		private static int iMenuIndexSetPencilLine;
		private static int iMenuIndexSetArc;
		private static int iMenuIndexSetArcCenterRadius;
		private static int iMenuIndexSetArc3Points;
		private static int iMenuIndexSetFrame;
		private static int iMenuIndexSetCicle;
		private static int iMenuIndexSetCircleCenterRadius;
		private static int iMenuIndexSetCircleCenterDiameter;
		private static int iMenuIndexSetCircleDiameter;
		private static int iMenuIndexSetPolygon;
		private static int iMenuIndexSetPolyLine;
		private static int iMenuIndexSetFilledPolygon;
		private static int iMenuIndexSetRect;
		private static int iMenuIndexSetRadius;
		private static int iMenuIndexSetAngle;
		private static int iMenuIndexSetSurface;
		private static int iMenuIndexSetEllipseCenterRadius;
		private static int iMenuIndexSetEllipseCenterDiameter;
		private static int iMenuIndexSetEllipseDiameter;
		private static int iMenuIndexSetImage;
		private static int iMenuIndexSetImageRect;
		private static int iMenuIndexSetImageRectCorners;
		private static int iMenuIndexSetLineSeperate;
		private static int iMenuIndexInsulationTape;
		private static int iMenuIndexInsulationTrapez;
		/// <summary>
		/// Plug-in metadata. The constructor fills these once, and the IPlugIn properties Name,
		/// Description, Author and Version return them unchanged.
		/// </summary>
		private readonly string pluginName;
		private readonly string pluginDescription;
		private readonly string pluginAuthor;
		private readonly string pluginVersion;

		#endregion

		#region Constructor / Deconstructor

		public Graphics2D()
		{
			// The name, description and author come from localized resources. The version is the
			// assembly version of the assembly that holds this code, turned into a string.
			pluginName = ResourceHelper.GetString("NewCategorie");
			pluginDescription = ResourceHelper.GetString("CADObjectsAndProperties");
			pluginAuthor = ResourceHelper.GetString("PlugInAuthor");
			pluginVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
		}

		/// <summary>
		/// One image list is shared by the category, all of its tools and the modification toolbar
		/// tool. Because it is static, a second Initialize run clears and refills the same instance
		/// rather than creating a new one.
		/// </summary>
		private static readonly ImageList imageList = new ImageList( );
		#endregion

		/// <summary>
		/// Initialisiert das Plugin und registriert Werkzeuge und Eigenschaften
		/// </summary>
		public void Initialize(IPlugInHost plugInHost)
		{
			// imageList final initialisieren und einfügen
			InitImageList();

			// eine Categorie nebst Tools erstellen
			CategoryToolsData category = new CategoryToolsData(ResourceHelper.GetGuid("PointGuid"));
			// The category carries the plug-in instance and the image list, so the host can
			// resolve every ToolImageIndex set below against this same list.
			category.CategoryPlugIn = (IPlugIn)this;
			category.CategoryAndToolsImageList = imageList;
			// iMenuIndexSet is the first icon added after the list is cleared, so it is 0 after a
			// successful InitImageList. The modification toolbar tool uses it as its category icon
			// as well.
			category.CategoryImageIndex = iMenuIndexSet;
			category.CategoryName = ResourceHelper.GetString("Points");
			category.CategoryToolTipText = category.CategoryName;
			category.CategoryTools = new ToolsDataList();

			// Tool 1
			ToolsData tool = new ToolsData(ResourceHelper.GetGuid("Points"));
			tool.ToolName = ResourceHelper.GetString("Points");
			tool.ToolType = ToolsData.TypeOfTool.PopupButton;
			tool.ToolImageIndex = iMenuIndexSetPoint;
			tool.ToolTipText = tool.ToolName;
			tool.SubOrHowTools = new ToolsDataList();
			// Each top-level tool is attached to a base object type with an index. Its properties
			// object is registered with the same type and index pair, here BasePoint and 0. The
			// insulation tool below uses BaseLine with 1 to stay apart from the plain line tool,
			// which uses BaseLine with 0.
			tool.AttachToBaseObjectType(typeof(BasePoint), 0);
			int idOfTool = category.CategoryTools.Add(tool);

			// Pop-up-Tool 1
			ToolsData toolSub = new ToolsData(ResourceHelper.GetGuid("PointAddElement"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("PointAddElement");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetPencilPoint;
			// The handler is a static method. The host passes it the view and the tool's Guid, and
			// it builds a PointTool only when the view is a graphic view with a document.
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddPointElementToolMenuClick);
			tool.SubOrHowTools.Add(toolSub);

			// Punkt-Properties registrieren
			Point2DProperties pr = new Point2DProperties(typeof(BasePoint), 0);
			// When this properties object later raises AddingDialogPages,
			// BaseProperties_AddingDialogPages matches it as Point2DProperties and adds a
			// Point2DPropertyPage.
			plugInHost.RegisterBasePropertiesObject(pr);

			// Tool 1
			tool = new ToolsData(ResourceHelper.GetGuid("Lines"));
			tool.ToolName = ResourceHelper.GetString("Lines");
			tool.ToolType = ToolsData.TypeOfTool.PopupButton;
			tool.ToolImageIndex = iMenuIndexSetLine;
			tool.ToolTipText = tool.ToolName;
			tool.SubOrHowTools = new ToolsDataList();
			tool.AttachToBaseObjectType(typeof(BaseLine), 0);
			category.CategoryTools.Add(tool);

			// Pop-up-Tool
			toolSub = new ToolsData(ResourceHelper.GetGuid("LineConnected"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("LineConnected");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetPencilLine;
			// The connected-line entry pushes an exclusive LineTool. LineTool is also registered
			// below as an options-control tool.
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddLineClick);
			int idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Linen-Properties registrieren
			Line2DProperties pr2 = new Line2DProperties(typeof(BaseLine), 0);
			// Registered as BaseLine with index 0. Its dialog page disables numeric length input
			// when the data object has no Parent.
			plugInHost.RegisterBasePropertiesObject(pr2);

			// Tool 2
			tool = new ToolsData(ResourceHelper.GetGuid("Circle"));
			tool.ToolName = ResourceHelper.GetString("Circle");
			tool.ToolType = ToolsData.TypeOfTool.PopupButton;
			tool.ToolImageIndex = iMenuIndexSetCicle;
			tool.ToolTipText = tool.ToolName;
			tool.SubOrHowTools = new ToolsDataList();
			tool.AttachToBaseObjectType(typeof(BaseCircle), 0);
			idOfTool = category.CategoryTools.Add(tool);

			// Pop-up-Tool 1
			toolSub = new ToolsData(ResourceHelper.GetGuid("CircleCenterRadius"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("CircleCenterRadius");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetCircleCenterRadius;
			// The count of defining points follows the circle type in every circle entry: 2 for
			// TwoPointsRadius and TwoPointsDiameter, 3 for ThreePoints.
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddCircleCenterRadiusClick);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool 2
			toolSub = new ToolsData(ResourceHelper.GetGuid("CircleCenterDiameter"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("CircleCenterDiameter");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetCircleCenterDiameter;
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddCircleCenterDiameterClick);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool 3
			toolSub = new ToolsData(ResourceHelper.GetGuid("CircleDiameter"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("CircleDiameter");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetCircleDiameter;
			// Despite its resource name "CircleDiameter", this entry creates a ThreePoints circle
			// with 3 points.
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddCircleDiameterClick);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Kreis-Properties registrieren
			Filled2DProperties fp = new Filled2DProperties(typeof(BaseCircle), 0, Filled2DType.Circle);
			// Filled2DProperties serves circles, rectangles, ellipses, arcs and polygons, told
			// apart only by the Filled2DType argument. All of them get the same
			// Filled2DPropertyPage in the dialog handler.
			plugInHost.RegisterBasePropertiesObject(fp);

			// Tool 3
			tool = new ToolsData(ResourceHelper.GetGuid("Rect"));
			tool.ToolName = ResourceHelper.GetString("Rect");
			tool.ToolType = ToolsData.TypeOfTool.PopupButton;
			tool.ToolImageIndex = iMenuIndexSetRect;
			tool.ToolTipText = tool.ToolName;
			tool.SubOrHowTools = new ToolsDataList();
			tool.AttachToBaseObjectType(typeof(BaseRect), 0);
			category.CategoryTools.Add(tool);

			// Pop-up-Tool
			toolSub = new ToolsData(ResourceHelper.GetGuid("RectCenterWidthHeight"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("RectCenterWidthHeight");
			toolSub.ToolTipText = toolSub.ToolName;
			// The "RectCenterWidthHeight" entry uses the Angle icon and calls
			// AddRectCenterWidthHeightClick, which creates a CenterWidthHeight rectangle. The next
			// entry uses the Radius icon and creates a Corners rectangle, so check both entries
			// when changing either one.
			toolSub.ToolImageIndex = iMenuIndexSetAngle;
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddRectCenterWidthHeightClick);
			tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool
			toolSub = new ToolsData(ResourceHelper.GetGuid("RectLowerLeftUpperRigth"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("RectLowerLeftUpperRigth");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetRadius;
			// The "RectLowerLeftUpperRigth" entry calls AddRectClick, which
			// creates a Corners rectangle.
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddRectClick);
			int idOfSubSubTool = tool.SubOrHowTools.Add(toolSub);

			// Rechteck-Properties registrieren
			Filled2DProperties fp2 = new Filled2DProperties(typeof(BaseRect), 0, Filled2DType.Rect);
			plugInHost.RegisterBasePropertiesObject(fp2);

			// Tool 4
			tool = new ToolsData(ResourceHelper.GetGuid("Ellipse"));
			tool.ToolName = ResourceHelper.GetString("Ellipse");
			tool.ToolType = ToolsData.TypeOfTool.PopupButton;
			tool.ToolImageIndex = iMenuIndexSetSurface;
			tool.ToolTipText = tool.ToolName;
			tool.SubOrHowTools = new ToolsDataList();
			tool.AttachToBaseObjectType(typeof(BaseEllipse), 0);
			idOfTool = category.CategoryTools.Add(tool);

			// Pop-up-Tool 1
			toolSub = new ToolsData(ResourceHelper.GetGuid("EllipseCenterRadius"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("EllipseCenterRadius");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetEllipseCenterRadius;
			// The ellipse entries mirror the circle entries: 2 points for the two radius and
			// diameter variants, 3 points for the last one.
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddEllipseCenterRadiusClick);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool 2
			toolSub = new ToolsData(ResourceHelper.GetGuid("EllipseCenterDiameter"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("EllipseCenterDiameter");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetEllipseCenterDiameter;
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddEllipseCenterDiameterClick);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool 3
			toolSub = new ToolsData(ResourceHelper.GetGuid("EllipseDiameter"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("EllipseDiameter");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetEllipseDiameter;
			// Despite its resource name "EllipseDiameter", this entry creates a ThreePoints
			// ellipse.
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddEllipseDiameterClick);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Ellipsen-Properties registrieren
			Filled2DProperties fp5 = new Filled2DProperties(typeof(BaseEllipse), 0, Filled2DType.Ellipse);
			plugInHost.RegisterBasePropertiesObject(fp5);

			// Tool 5
			tool = new ToolsData(ResourceHelper.GetGuid("Arc"));
			tool.ToolName = ResourceHelper.GetString("Arc");
			tool.ToolType = ToolsData.TypeOfTool.PopupButton;
			tool.ToolImageIndex = iMenuIndexSetArc;
			tool.ToolTipText = tool.ToolName;
			tool.SubOrHowTools = new ToolsDataList();
			tool.AttachToBaseObjectType(typeof(BaseArc), 0);
			category.CategoryTools.Add(tool);

			// Pop-up-Tool
			toolSub = new ToolsData(ResourceHelper.GetGuid("ArcCenterRadiusAngle"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("ArcCenterRadiusAngle");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetArcCenterRadius;
			// The "ArcCenterRadiusAngle" entry creates an ArcTool of type ThreePointsRadius with 3
			// points. All three arc entries pass 3.
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddArcCenterRadius);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool
			toolSub = new ToolsData(ResourceHelper.GetGuid("Arc3Points"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("Arc3Points");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetArc3Points;
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddArc3Points);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool
			toolSub = new ToolsData(ResourceHelper.GetGuid("CubicArc"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("CubicArc");
			toolSub.ToolTipText = toolSub.ToolName;
			// The cubic arc entry uses iMenuIndexSetFrame, which InitImageList loads from
			// ArcBezier.bmp, and creates an ArcTool of type ThreePointsDiameter.
			toolSub.ToolImageIndex = iMenuIndexSetFrame;
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddCubicArc);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Bogen-Properties registrieren
			Filled2DProperties fp6 = new Filled2DProperties(typeof(BaseArc), 0, Filled2DType.Arc);
			plugInHost.RegisterBasePropertiesObject(fp6);

			// Tool 6
			tool = new ToolsData(ResourceHelper.GetGuid("Polygon"));
			tool.ToolName = ResourceHelper.GetString("Polygon");
			tool.ToolType = ToolsData.TypeOfTool.PopupButton;
			tool.ToolImageIndex = iMenuIndexSetPolygon;
			tool.ToolTipText = tool.ToolName;
			tool.SubOrHowTools = new ToolsDataList();
			tool.AttachToBaseObjectType(typeof(BasePoly), 0);
			category.CategoryTools.Add(tool);

			// Pop-up-Tool
			toolSub = new ToolsData(ResourceHelper.GetGuid("PolyLine"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("PolyLine");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetPolyLine;
			// Both polygon entries build a PolyTool with the same "PolygoneLine" name resource and
			// differ only in PolyType: Open for the polyline, Closed here in the next entry.
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddPolyLineClick);
			tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool
			toolSub = new ToolsData(ResourceHelper.GetGuid("PolygonClosed"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("PolygonClosed");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetFilledPolygon;
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddPolygonClick);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Polygon-Properties registrieren
			Filled2DProperties fp7 = new Filled2DProperties(typeof(BasePoly), 0, Filled2DType.Poly);
			plugInHost.RegisterBasePropertiesObject(fp7);

			// Tool 7
			tool = new ToolsData(ResourceHelper.GetGuid("Picture"));
			tool.ToolName = ResourceHelper.GetString("Picture");
			tool.ToolType = ToolsData.TypeOfTool.PopupButton;
			tool.ToolImageIndex = iMenuIndexSetImage;
			tool.ToolTipText = tool.ToolName;
			tool.SubOrHowTools = new ToolsDataList();
			tool.AttachToBaseObjectType(typeof(BaseImage), 0);
			idOfTool = category.CategoryTools.Add(tool);

			// Pop-up-Tool 1
			toolSub = new ToolsData(ResourceHelper.GetGuid("ImageInsertRectClickedWindow"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("ImageInsertRectClickedWindow");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetImageRect;
			// Both image entries pick a file before the tool is pushed. This entry places the
			// image with two corner points; the next one uses three points.
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddImageClickRect);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool 2
			toolSub = new ToolsData(ResourceHelper.GetGuid("ImageInsertRectScreen"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("ImageInsertRectScreen");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetImageRectCorners;
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddImageClickRectCorners);
			tool.SubOrHowTools.Add(toolSub);

			// Bild-Properties registrieren
			Image2DProperties imgp = new Image2DProperties(typeof(BaseImage), 0, Filled2DType.Rect);
			plugInHost.RegisterBasePropertiesObject(imgp);

			// Tool 8
			tool = new ToolsData(new Guid("B7E5F480-6C48-4424-86A7-C3EC2DD5A2E1"));
			tool.ToolName = ResourceHelper.GetString("Insulation");
			tool.ToolType = ToolsData.TypeOfTool.PopupButton;
			tool.ToolImageIndex = iMenuIndexInsulationTape;
			tool.ToolTipText = tool.ToolName;
			tool.SubOrHowTools = new ToolsDataList();
			// Index 1 keeps insulation lines separate from the plain Lines tool on BaseLine index
			// 0. The properties registered at the end of this block use the same pair.
			tool.AttachToBaseObjectType(typeof(BaseLine), 1);
			idOfTool = category.CategoryTools.Add(tool);

			// Pop-up-Tool 1
			toolSub = new ToolsData(new Guid("AA09DBD0-D1B2-4afb-942D-7F80E02A75FC"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("InsulationTape");
			toolSub.ToolTipText = toolSub.ToolName;
			// The insulation tape entry reuses the line icon, and the insulation rectangle entry
			// reuses the Angle icon.
			toolSub.ToolImageIndex = iMenuIndexSetLine;
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddInsulationLineClick);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool 2
			toolSub = new ToolsData(new Guid("ADC01DA0-36A1-454e-98DA-0334E31CB475"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("InsulationRect");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexSetAngle;
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddInsulationRectClick);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Pop-up-Tool 3
			toolSub = new ToolsData(new Guid("72DFB4A1-359F-423e-9674-BB6D2F3659E0"));
			toolSub.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolSub.ToolName = ResourceHelper.GetString("InsulationTrapezoidalLine");
			toolSub.ToolTipText = toolSub.ToolName;
			toolSub.ToolImageIndex = iMenuIndexInsulationTrapez;
			toolSub.ToolClickHandler = new ToolClickEventHandler(AddInsulationTrapezClick);
			idOfSubTool = tool.SubOrHowTools.Add(toolSub);

			// Linenlinien-Isolierung-Properties registrieren
			Line2DProperties liop = new Line2DProperties(typeof(BaseLine), 1);
			plugInHost.RegisterBasePropertiesObject(liop);

			// registrieren
			plugInHost.CategoryAddTools(category);

			// Tool 9
			ToolsData toolp = new ToolsData(new Guid("95E197C7-73B2-4fb8-8D04-FA65C1EA6576"));
			toolp.ToolType = ToolsData.TypeOfTool.PopupButton;
			toolp.ToolName = ResourceHelper.GetString("WindArrow");
			toolp.ToolTipText = toolp.ToolName;
			toolp.ToolImageIndex = iMenuIndexSetLineSeperate;
			toolp.ToolClickHandler = new ToolClickEventHandler(AddLineElementToolMenuClick);
			plugInHost.ModificationToolbarAddTool(ResourceHelper.GetString("NewCategorie1"), iMenuIndexSet, imageList, toolp);

			// This is a static event on BaseProperties and the handler is static. Any earlier
			// subscription is removed first, and Dispose removes it as well.
			BaseProperties.AddingDialogPages -= BaseProperties_AddingDialogPages;
			// Removing a handler that is not attached does nothing, so the first run is
			// unaffected. On a repeated Initialize the removal keeps the static handler attached
			// once, so each dialog still gets one page per properties object.
			BaseProperties.AddingDialogPages += BaseProperties_AddingDialogPages;

			// Eigenschaftsfenster-Objekte
			Brivelin.CyCore.Application.RegisterOptionsControlTool(typeof(LineTool), ResourceHelper.GetString("LineTool"));
			Brivelin.CyCore.Application.RegisterOptionsControlTool(typeof(PolyTool), ResourceHelper.GetString("PolygonTool"));

			// die in der ToolBar angezeigte Werkzeuge setzen
			TestSetToolBarTools();

			// The host raises this category's event with the document, foil and scale, and reads
			// back the view from returnedData. CreateGraphics2DView sets it only on success.
			ProjectStartCategorie projectStartCategorie = new ProjectStartCategorie(ResourceHelper.GetString("Graphics2D"));
			projectStartCategorie.projectStartCategorieEventHandler += new ProjectStartCategorieEventHandler(CreateGraphics2DView);
			plugInHost.AddProjectStartCategorie(projectStartCategorie);
		}

		/// <summary>
		/// Diese Funktion setzt die Tools, welche in der 
		/// ToolBar des Plugins dargestellt werden sollen
		/// </summary>
		private void TestSetToolBarTools()
		{
			// All assignments set static toolbar settings to visible. If one assignment throws,
			// the later ones are skipped and only the stack trace is logged.
			try
			{
				// Tool-Bars mit entsprechenden Werkzeugen einrichten
				Settings.ToolBarSettings.StandardBar.grid = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.StandardBar.snap = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.StandardBar.showLineWidth = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.StandardBar.showGuides = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.WindowsBar.tabbedMDI = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.WindowsBar.mdiLayoutCascade = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.WindowsBar.mdiLayoutHorizontalTile = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.WindowsBar.mdiLayoutVerticalTile = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.WindowsBar.savePicture = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.WindowsBar.graphicsView = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.ModificationBar.modificationCategories = Settings.eToolBarSetting.visible;
				Settings.ToolBarSettings.MainMenu.SettingsMenu.customHatchEdit = Settings.eToolBarSetting.visible;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}

		#region IPlugIn Membres


		/// <summary>
		/// Removes the static event subscription. The shared image list stays alive after
		/// Dispose.
		/// </summary>
		public void Dispose()
		{
			// Undoes the subscription made in Initialize. Neither the tools registered with the
			// host nor the shared image list are touched here.
			BaseProperties.AddingDialogPages -= BaseProperties_AddingDialogPages;
		}


		/// <summary>
		/// Property discribing the plugin
		/// </summary>
		public string Description
		{
			get { return pluginDescription; }
		}


		/// <summary>
		/// Property discribing the plugin-Author
		/// </summary>
		public string Author
		{
			get { return pluginAuthor; }
		}


		/// <summary>
		/// Property for the pluginname
		/// </summary>
		public string Name
		{
			get { return pluginName; }
		}


		/// <summary>
		/// Property for the Plugin Version
		/// </summary>
		public string Version
		{
			get { return pluginVersion; }
		}


		/// <summary>
		/// Builds a graphics view for a new project from the event data. The 'as' casts give null
		/// when the document or foil has another type, and that null is passed on to
		/// ViewManGraphics and CreateView.
		/// </summary>
		private void CreateGraphics2DView(ProjectStartCategorieEventArgs e)
		{
			try
			{
				Document doc = e.dataDoc as Document;
				BFoil foil = e.dataFoil as BFoil;
				double scale = e.scale;

				// View auf geozentrischer View basierend erstellen
				ViewManGraphics manProtokoll = new ViewManGraphics(doc, null);
				// The scale is set on the view manager before the view is created. It is copied to
				// the view properties later.
				manProtokoll.Scale = scale;

				IView view = Brivelin.CyCore.Application.CreateView(doc, manProtokoll, foil, false);

				// GraphicsView auf View anscheinend als ViewMap deklariert!!!
				ViewMapGeo viewMapGeo = view.ViewMap as ViewMapGeo;

				// When the view map is not a ViewMapGeo, the method returns without setting
				// returnedData, so the caller keeps whatever value was there.
				if (viewMapGeo == null) return;

				// Profil einsetzen
				viewMapGeo.ActiveFoil = (BFoil)viewMapGeo.ViewFoil;

				// Bekommt Graphics-Protokoll Namen
				BView2D pxmv = viewMapGeo.ViewFoil as BView2D;
				// Only a BView2D foil gets the localized "Protocol" name and the manager's scale.
				// FireAppliedData is called after both values are set.
				if (pxmv != null)
				{
					string PROTOKOLLE = ResourceHelper.GetString("Protocol");
					pxmv.ViewProps.ObjectName = PROTOKOLLE;
					pxmv.ViewProps.Scale = manProtokoll.Scale;
					pxmv.FireAppliedData(null);
				}

				// Alles anzeigen
				if (viewMapGeo != null)
				{
					viewMapGeo.ShowAll();
				}

				// This is the only place the created view is handed back to the host.
				e.returnedData = view;
			}
			catch (Exception exp)
			{
				// Every failure in view creation is caught and logged with its stack trace, so no
				// exception reaches the host's start-category code.
				Logging.Log(this, exp.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Obtain Line Element
		/// </summary>
		private void AddLineElementToolMenuClick(IView iv, Guid tdGuid)
		{
			try
			{
				string OBERFLAECHE = ResourceHelper.GetString("WindArrow");

				// Line erstellen ...
				ToolLineSeperate whlpr =
					new ToolLineSeperate(iv.Document,
								 iv.ActiveFoil,
								 OBERFLAECHE,
								 null, Tool.ExclusiveMode.Exclusive);
				whlpr.statusText = OBERFLAECHE;

				// ... und Tool dem Stack hinzufügen
				iv.Document.ToolStack.Push(whlpr, true);

				// Cursor für das primitive-Werkzeug hinzufügen
				// ab sofort behandelt der Cursor die messagehandles
				// des Windows
				CursorLineSelect cgl = new CursorLineSelect(whlpr);
				// The flags let the cursor select both lines and planes.
				cgl.cursorFlags = CursorLineSelectFlags.line | CursorLineSelectFlags.plane;

				// Werkzeug zum Selektieren von Linien hinzufügen
				ToolLineSelect lgl = new ToolLineSelect(iv.Document,
												iv.ActiveFoil,
												OBERFLAECHE,
												cgl, null);
				lgl.statusText = OBERFLAECHE;
				// The select tool also gets its own cursor, bound to itself, separate from cgl,
				// which belongs to the separator tool. Both cursors get the same line and plane
				// flags.
				lgl.Cursor = new CursorLineSelect(lgl);
				// Selektieren von Gitterlinien
				((CursorLineSelect) lgl.Cursor).cursorFlags = CursorLineSelectFlags.line |
															  CursorLineSelectFlags.plane;

				iv.Document.ToolStack.Push(lgl, true);
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Punkt Element
		/// </summary>
		private static void AddPointElementToolMenuClick(IView iv, Guid tdGuid)
		{
			// Same pattern as the other static handlers. Nothing happens unless iv is non-null, is
			// a graphic view and has a document. Otherwise a new tool is pushed with 'true' as the
			// second argument.
			try
			{
				if (iv != null)
				{
					if (iv.IsGraphicView && iv.Document != null)
					{
						Tool whlpr =
							new PointTool(iv.Document,
										  iv.ActiveFoil,
										  ResourceHelper.GetString("Point"));
						iv.Document.ToolStack.Push(whlpr, true);
					}
				}
			}
			catch (Exception ee)
			{
				// Static handlers have no instance, so they log with a null owner.
				Logging.Log(null, ee.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Erhält die Linien Element
		/// </summary>
		private static void AddLineClick(IView iv, Guid tdGuid)
		{
			try
			{
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						// nur im Server
						// also in der eigtl GraphikView
						if (iv.Document != null)
						{
							// An exclusive LineTool with a null fourth argument. The same null and
							// exclusive mode are passed to the circle, ellipse, arc and insulation
							// line tools.
							Tool whlpr =
								new LineTool(iv.Document,
											 iv.ActiveFoil,
											 ResourceHelper.GetString("Linie"),
											 null, Tool.ExclusiveMode.Exclusive);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Kreis Element
		/// </summary>
		private static void AddCircleCenterRadiusClick(IView iv, Guid tdGuid)
		{
			try
			{
				// circleCenterRadius
				if (iv != null)
				{
					if (iv.IsGraphicView && iv.Document != null)
					{
						// Center and radius circle: 2 points of type TwoPointsRadius. The final
						// false argument is the same in every circle and ellipse handler.
						Tool whlpr =
							new CircleTool(iv.Document,
										   iv.ActiveFoil,
										   ResourceHelper.GetString("Circle"),
										   null, Tool.ExclusiveMode.Exclusive, 2,
										   ToolCircle.CircleType.TwoPointsRadius, false);

						iv.Document.ToolStack.Push(whlpr, true);
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Kreis Element
		/// </summary>
		private static void AddCircleCenterDiameterClick(IView iv, Guid tdGuid)
		{
			try
			{
				// circleCenterDiameter
				if (iv != null)
				{
					if (iv.IsGraphicView && iv.Document != null)
					{
						// Center and diameter circle: 2 points of type TwoPointsDiameter.
						Tool whlpr =
							new CircleTool(iv.Document,
										   iv.ActiveFoil,
										   ResourceHelper.GetString("Circle"),
										   null, Tool.ExclusiveMode.Exclusive, 2,
										   ToolCircle.CircleType.TwoPointsDiameter, false);
						iv.Document.ToolStack.Push(whlpr, true);
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Kreis Element
		/// </summary>
		private static void AddCircleDiameterClick(IView iv, Guid tdGuid)
		{
			try
			{
				// circleDiameter
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// Three points of type ThreePoints. The point count matches the type,
							// as in the other circle handlers.
							Tool whlpr =
								new CircleTool(iv.Document, iv.ActiveFoil,
											   ResourceHelper.GetString("Circle"),
											   null, Tool.ExclusiveMode.Exclusive, 3,
											   ToolCircle.CircleType.ThreePoints, false);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Arc-Element
		/// </summary>
		private static void AddArcCenterRadius(IView iv, Guid tdGuid)
		{
			try
			{
				// arcCenterRadius
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// The center, radius and angle arc uses 3 points of type
							// ThreePointsRadius.
							Tool whlpr =
								new ArcTool(iv.Document,
											iv.ActiveFoil,
											ResourceHelper.GetString("Arc"),
											null, Tool.ExclusiveMode.Exclusive, 3,
											ToolArc.ArcType.ThreePointsRadius);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Arc-Element
		/// </summary>
		private static void AddArc3Points(IView iv, Guid tdGuid)
		{
			try
			{
				// arc3Points
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// A plain three-point arc.
							Tool whlpr =
								new ArcTool(iv.Document,
											iv.ActiveFoil,
											ResourceHelper.GetString("Arc"),
											null, Tool.ExclusiveMode.Exclusive, 3,
											ToolArc.ArcType.ThreePoints);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Arc-Element
		/// </summary>
		private static void AddCubicArc(IView iv, Guid tdGuid)
		{
			try
			{
				// cubicArc
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// The cubic arc entry is served by an ArcTool of type
							// ThreePointsDiameter with 3 points.
							Tool whlpr =
								new ArcTool(iv.Document,
											iv.ActiveFoil,
											ResourceHelper.GetString("Arc"),
											null, Tool.ExclusiveMode.Exclusive, 3,
											ToolArc.ArcType.ThreePointsDiameter);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den PolyElement
		/// </summary>
		private static void AddPolyLineClick(IView iv, Guid tdGuid)
		{
			try
			{
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// Open PolyTool: the polyline is not closed.
							Tool whlpr =
								new PolyTool(iv.Document,
											 iv.ActiveFoil,
											 ResourceHelper.GetString("PolygoneLine"),
											 ToolPolygon.PolyType.Open);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Poly-Element
		/// </summary>
		private static void AddPolygonClick(IView iv, Guid tdGuid)
		{
			try
			{
				// polygon
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// Same PolyTool and name resource as the polyline entry, but Closed.
							Tool whlpr =
								new PolyTool(iv.Document,
											 iv.ActiveFoil,
											 ResourceHelper.GetString("PolygoneLine"),
											 ToolPolygon.PolyType.Closed);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Rect-Element
		/// </summary>
		private static void AddRectCenterWidthHeightClick(IView iv, Guid tdGuid)
		{
			try
			{
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// createRect
							Tool whlpr =
								new RectTool(iv.Document, iv.ActiveFoil,
											 ResourceHelper.GetString("Rect"), 3,
											 ToolRectangle.RectType.ThreePoints);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Rect-Element
		/// </summary>
		private static void AddRectClick(IView iv, Guid tdGuid)
		{
			try
			{
				if (iv != null)
				{
					if (iv.IsGraphicView && iv.Document != null)
					{
						// A two-point rectangle of type TwoPoints, defined by two corners.
						Tool whlpr =
							new RectTool(iv.Document, iv.ActiveFoil,
										 ResourceHelper.GetString("Rect"), 2,
										 ToolRectangle.RectType.TwoPoints);
						iv.Document.ToolStack.Push(whlpr, true);
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Ellipse-Element
		/// </summary>
		private static void AddEllipseCenterRadiusClick(IView iv, Guid tdGuid)
		{
			try
			{
				// ellipseCenterRadius
				if (iv != null)
				{
					if (iv.IsGraphicView && iv.Document != null)
					{
						// The ellipse handlers mirror the circle handlers with EllipseTool and the
						// "EditEllipse" name: 2 points for the radius and diameter variants, 3 for
						// ThreePoints.
						Tool whlpr =
							new EllipseTool(iv.Document,
											iv.ActiveFoil,
											ResourceHelper.GetString("EditEllipse"),
											null, Tool.ExclusiveMode.Exclusive, 2,
											ToolEllipse.EllipseType.TwoPointsRadius, false);
						iv.Document.ToolStack.Push(whlpr, true);
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Ellipse-Element
		/// </summary>
		private static void AddEllipseCenterDiameterClick(IView iv, Guid tdGuid)
		{
			try
			{
				// ellipseCenterDiameter
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// Center and diameter ellipse with 2 points.
							Tool whlpr =
								new EllipseTool(iv.Document,
												iv.ActiveFoil,
												ResourceHelper.GetString("EditEllipse"),
												null, Tool.ExclusiveMode.Exclusive, 2,
												ToolEllipse.EllipseType.TwoPointsDiameter, false);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Ellipse-Element
		/// </summary>
		private static void AddEllipseDiameterClick(IView iv, Guid tdGuid)
		{
			try
			{
				// ellipseDiameter
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// Three-point ellipse.
							Tool whlpr =
								new EllipseTool(iv.Document,
												iv.ActiveFoil,
												ResourceHelper.GetString("EditEllipse"),
												null, Tool.ExclusiveMode.Exclusive, 3,
												ToolEllipse.EllipseType.ThreePoints, false);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Image-Element
		/// </summary>
		private static void AddImageClickRect(IView iv, Guid tdGuid)
		{
			try
			{
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// The image tool asks for a file before it becomes active. GetFileName
							// returning false, for example when the choice is cancelled, leaves
							// the tool stack unchanged.
							ImageTool whlpr;
							// imageRect
							whlpr = new ImageTool(iv.Document, iv.ActiveFoil,
												  ResourceHelper.GetString("Rect"), 2,
												  ToolRectangle.RectType.TwoPoints);
							if (whlpr.GetFileName())
							{
								iv.Document.ToolStack.Push(whlpr, true);
							}
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Image-Element
		/// </summary>
		private static void AddImageClickRectCorners(IView iv, Guid tdGuid)
		{
			try
			{
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// Same as AddImageClickRect, but the image rectangle is placed with 3
							// points of type ThreePoints.
							ImageTool whlpr;
							// imageRectCorners
							whlpr = new ImageTool(iv.Document,
												  iv.ActiveFoil,
												  ResourceHelper.GetString("Rect"), 3,
												  ToolRectangle.RectType.ThreePoints);
							if (whlpr.GetFileName())
							{
								iv.Document.ToolStack.Push(whlpr, true);
							}
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den InsulationLine-Element
		/// </summary>
		private static void AddInsulationLineClick(IView iv, Guid tdGuid)
		{
			try
			{
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// An exclusive InsulationLineTool named with the "Insulation"
							// resource, like the other two insulation handlers.
							Tool whlpr =
								new InsulationLineTool(iv.Document,
												iv.ActiveFoil,
												ResourceHelper.GetString("Insulation"),
												null, Tool.ExclusiveMode.Exclusive);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den Rect-Element
		/// </summary>
		private static void AddInsulationRectClick(IView iv, Guid tdGuid)
		{
			try
			{
				if (iv != null)
				{
					if (iv.IsGraphicView)
					{
						if (iv.Document != null)
						{
							// An insulation rectangle with 3 points of type ThreePoints, the same
							// shape input as AddRectCenterWidthHeightClick.
							Tool whlpr =
								new InsulationRectTool(iv.Document,
												iv.ActiveFoil,
												ResourceHelper.GetString("Insulation"), 3,
												ToolRectangle.RectType.ThreePoints);
							iv.Document.ToolStack.Push(whlpr, true);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Erhält den InsulationTrapez-Element
		/// </summary>
		private static void AddInsulationTrapezClick(IView iv, Guid tdGuid)
		{
			try
			{
				if (iv != null)
				{
					if (iv.IsGraphicView && iv.Document != null)
					{
						// The trapezoid tool takes only the document, foil and name, with no point
						// count or mode.
						Tool whlpr =
							new ToolInsulationTrapez(iv.Document,
											iv.ActiveFoil, ResourceHelper.GetString("Insulation"));
						iv.Document.ToolStack.Push(whlpr, true);
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
			}
		}


		#endregion

		/// <summary>
		/// Ereignishandler für das Hinzufügen von Dialogseiten
		/// - Hier einige Submodulearten einfügen
		/// </summary>
		private static void BaseProperties_AddingDialogPages(object sender, AddDialogPagesEventArgs e)
		{
			// Adds one property page for the sender, chosen by its runtime type. The first
			// matching 'is' test wins, and senders of any other type add nothing. Each page gets
			// the sender as its data reference and a tree and list bitmap before it is added to
			// the dialog's page nodes.
			try
			{
				CyDialogData data;
				CyDialogPage pro1;
				CyPageNode pn;
				// Point2DProperties, registered in Initialize for BasePoint index 0, gets the
				// point page.
				if (sender is Point2DProperties)
				{
					// Punkt-Properties hinzufügen
					pro1 = new Point2DPropertyPage();
					pro1.SetDataReference(sender as CyDialogData);
					pro1.TreeImage = ResourceHelper.LoadBitmap("Point.bmp");
					pro1.ListImage = ResourceHelper.LoadBitmap("ListPoint.bmp");
					pn = e.PageDialog.PageContainer.PageNodes.Add(pro1);
				}
				else if (sender is Line2DProperties)
				{
					Line2DPropertyPage ppl = new Line2DPropertyPage();
					ppl.SetDataReference(sender as CyDialogData);
					ppl.TreeImage = ResourceHelper.LoadBitmap("Line.bmp");
					ppl.ListImage = ResourceHelper.LoadBitmap("ListLine.bmp");
					pn = e.PageDialog.PageContainer.PageNodes.Add(ppl);

					// ohne übergeordnetes Objekt keine Längeneingabe
					data = sender as CyDialogData;
					if (data.Parent == null)
					{
						ppl.EnableNumLength = false;
					}
				}
				else if (sender is Image2DProperties)
				{
					Image2DPropertyPage ip = new Image2DPropertyPage();
					ip.SetDataReference(sender as CyDialogData);
					ip.TreeImage = ResourceHelper.LoadBitmap("PictureDesign.bmp");
					ip.ListImage = ResourceHelper.LoadBitmap("ListPictureDesign.bmp");
					pn = e.PageDialog.PageContainer.PageNodes.Add(ip);
				}
				else if (sender is Filled2DProperties)
				{
					Filled2DPropertyPage r = new Filled2DPropertyPage();
					r.SetDataReference(sender as CyDialogData);
					r.TreeImage = ResourceHelper.LoadBitmap("RectDesign.bmp");
					r.ListImage = ResourceHelper.LoadBitmap("ListRectDesign.bmp");
					pn = e.PageDialog.PageContainer.PageNodes.Add(r);
				}
				else if (sender is SymbolProperties)
				{
					SymbolPropertiesPage sp = new SymbolPropertiesPage();
					sp.SetDataReference(sender as CyDialogData);
					sp.TreeImage = ResourceHelper.LoadBitmap("SymbolDesign.bmp");
					sp.ListImage = ResourceHelper.LoadBitmap("ListSymbolDesign.bmp");
					pn = e.PageDialog.PageContainer.PageNodes.Add(sp);
				}
			}
			catch (Exception exp)
			{
				// A failure while building a page is logged, and the dialog goes on with the pages
				// added so far.
				Logging.Log(null, exp.StackTrace, LoggingType.Error);
			}
		}


		/// <summary>
		/// Clears the shared list and adds every icon in a fixed order. Each index is the return
		/// value of Images.Add, that is, the image's position. Bitmaps loaded more than once, such
		/// as PencilAddXYZ.bmp, get a separate index each time. If a load throws part-way, the
		/// remaining index fields keep their earlier values, which is 0 on the first run.
		/// </summary>
		private static void InitImageList()
		{
			try
			{
				// Icon für plugin-Menü-Item in den Hauptmenü und in der Symbolleiste hinzufügen	
				// Transluent-Bereiche finden und zu "transparent" setzen
				imageList.TransparentColor = Color.Magenta;

				// bevor wir disc in ein classen array sichern löschen wir alte Einträge,
				// denn eventuell wurde das plugin vorher schon mal gestartet
				imageList.Images.Clear();

				// Plugin-Icon
				iMenuIndexSet = imageList.Images.Add(ResourceHelper.LoadBitmap("new_point.bmp"), imageList.TransparentColor);
				iMenuIndexSetPoint = imageList.Images.Add(ResourceHelper.LoadBitmap("Point.bmp"), imageList.TransparentColor);
				iMenuIndexSetPencilPoint = imageList.Images.Add(ResourceHelper.LoadBitmap("PointAddElement.bmp"), imageList.TransparentColor);
				iMenuIndexSetLine = imageList.Images.Add(ResourceHelper.LoadBitmap("Line.bmp"), imageList.TransparentColor);
				iMenuIndexSetPencilLine = imageList.Images.Add(ResourceHelper.LoadBitmap("PencilAddLine.bmp"), imageList.TransparentColor);
				iMenuIndexSetArc = imageList.Images.Add(ResourceHelper.LoadBitmap("Arc.bmp"), imageList.TransparentColor);
				iMenuIndexSetArcCenterRadius = imageList.Images.Add(ResourceHelper.LoadBitmap("PencilAddXYZ.bmp"), imageList.TransparentColor);
				iMenuIndexSetArc3Points = imageList.Images.Add(ResourceHelper.LoadBitmap("PencilAddPlane.bmp"), imageList.TransparentColor);
				iMenuIndexSetFrame = imageList.Images.Add(ResourceHelper.LoadBitmap("ArcBezier.bmp"), imageList.TransparentColor);
				iMenuIndexSetCicle = imageList.Images.Add(ResourceHelper.LoadBitmap("Circle.bmp"), imageList.TransparentColor);
				iMenuIndexSetCircleCenterRadius = imageList.Images.Add(ResourceHelper.LoadBitmap("PencilAddXYZ.bmp"), imageList.TransparentColor);
				iMenuIndexSetCircleCenterDiameter = imageList.Images.Add(ResourceHelper.LoadBitmap("PencilAddXYZPoints.bmp"), imageList.TransparentColor);
				iMenuIndexSetCircleDiameter = imageList.Images.Add(ResourceHelper.LoadBitmap("PencilAddPlane.bmp"), imageList.TransparentColor);
				iMenuIndexSetPolygon = imageList.Images.Add(ResourceHelper.LoadBitmap("Polygon.bmp"), imageList.TransparentColor);
				iMenuIndexSetPolyLine = imageList.Images.Add(ResourceHelper.LoadBitmap("PolyLine.bmp"), imageList.TransparentColor);
				iMenuIndexSetFilledPolygon = imageList.Images.Add(ResourceHelper.LoadBitmap("PolygonPixelDrawn.bmp"), imageList.TransparentColor);
				iMenuIndexSetRect = imageList.Images.Add(ResourceHelper.LoadBitmap("Rect.bmp"), imageList.TransparentColor);
				iMenuIndexSetRadius = imageList.Images.Add(ResourceHelper.LoadBitmap("Radius.bmp"), imageList.TransparentColor);
				iMenuIndexSetAngle = imageList.Images.Add(ResourceHelper.LoadBitmap("Angle.bmp"), imageList.TransparentColor);
				iMenuIndexSetSurface = imageList.Images.Add(ResourceHelper.LoadBitmap("Ellipse.bmp"), imageList.TransparentColor);
				iMenuIndexSetEllipseCenterRadius = imageList.Images.Add(ResourceHelper.LoadBitmap("PencilAddXYZ.bmp"), imageList.TransparentColor);
				iMenuIndexSetEllipseCenterDiameter = imageList.Images.Add(ResourceHelper.LoadBitmap("PencilAddXYZPoints.bmp"), imageList.TransparentColor);
				iMenuIndexSetEllipseDiameter = imageList.Images.Add(ResourceHelper.LoadBitmap("PencilAddPlane.bmp"), imageList.TransparentColor);
				iMenuIndexSetImage = imageList.Images.Add(ResourceHelper.LoadBitmap("Picture.bmp"), imageList.TransparentColor);
				iMenuIndexSetImageRect = imageList.Images.Add(ResourceHelper.LoadBitmap("Rect.bmp"), imageList.TransparentColor);
				iMenuIndexSetImageRectCorners = imageList.Images.Add(ResourceHelper.LoadBitmap("Angle.bmp"), imageList.TransparentColor);
				// Linie trennen
				iMenuIndexSetLineSeperate = imageList.Images.Add(new Bitmap(typeof(Graphics2D), "LineSeperate.bmp"), imageList.TransparentColor);
				// Isolierung
				iMenuIndexInsulationTape = imageList.Images.Add(new Bitmap(typeof(Graphics2D), "InsulationC.bmp"), imageList.TransparentColor);
				// Isolierung trapezförmig
				iMenuIndexInsulationTrapez = imageList.Images.Add(new Bitmap(typeof(Graphics2D), "InsulationTrapez.bmp"), imageList.TransparentColor);
			}
			catch (Exception exp)
			{
				// The plug-in still initializes after an icon error. Tools added afterwards may
				// then point at missing or earlier icons.
				Logging.Log(null, exp.StackTrace, LoggingType.Error);
			}
		}

	}
}
