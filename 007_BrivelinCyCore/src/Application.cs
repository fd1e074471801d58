using System;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Serialization;
using Brivelin.PrilaZo.Threading;
using Brivelin.CyMath;
using Brivelin.DalraVel;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.Editing.Wizards;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Measurement;
using Brivelin.CyCore.Measuring;
using Brivelin.CyCore.Sections;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.Printing;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;

namespace Brivelin.CyCore
{
	/// <summary>
	/// The central application class.
	/// </summary>
	public sealed class Application
	{
		/// <summary>
		/// private constructor
		/// </summary>
		///
		private Application() {}
		/// <summary>
		/// document manager
		/// </summary>
		///
		private static readonly IDocumentManager s_docManager = new DocumentManager();
		/// <summary>
		/// document list
		/// </summary>
		///
		private static readonly ArrayList s_docList = new ArrayList();
		/// <summary>
		/// the property list for common properties
		/// </summary>
		///
		static private readonly BasePropertiesCollection s_basePropertiesCollection = new BasePropertiesCollection();
		/// <summary>
		/// the mdi parent window
		/// </summary>
		///
		private static IMDIParent s_mdiParent = null;
		/// <summary>
		/// the plug-in host
		/// </summary>
		///
		private static readonly DalraVelHost s_plugInHost = new DalraVelHost();
		/// <summary>
		/// application settings
		/// </summary>
		///
		private static readonly AppSettings s_settings = new AppSettings();
		/// <summary>
		/// visual settings
		/// </summary>
		///
		private static readonly VisuSettings s_visuSettings = new VisuSettings();
		/// <summary>
		/// internal category dictionary
		/// </summary>
		///
		private static readonly StringObjectDictionary s_categoryDict = new StringObjectDictionary();
		/// <summary>
		/// internal parent dictionary
		/// </summary>
		///
		private static readonly BaseDictionary<Type, Type> s_internalDict = new BaseDictionary<Type, Type>();
		/// <summary>
		/// the default radial grid
		/// </summary>
		///
		private static V2DGridRadial s_radialGrid = null;
		/// <summary>
		/// application common settings
		/// </summary>
		///
		private static readonly CommonSettings s_commonSettings = new CommonSettings();
		/// <summary>
		/// unit settings
		/// </summary>
		///
		private static UnitSettings s_unitSettings = null;
		/// <summary>
		/// options control dictionary
		/// </summary>
		///
		private static readonly BaseDictionary<Type, string> s_optionsControlDict = new BaseDictionary<Type, string>();
		/// <summary>
		/// any open tool options control
		/// </summary>
		///
		private static ToolOptionsWindow s_toolOptionsWindow = null;
		/// <summary>
		/// the active document
		/// </summary>
		///
		private static Document s_activeDocument = null;
		/// <summary>
		/// shared copy buffer
		/// </summary>
		///
		private static readonly BaseObjectCollList s_copyBuffer = new BaseObjectCollList();
		/// <summary>
		/// the thread controller
		/// </summary>
		/// 
		private static readonly ThreadController s_threadController = new ThreadController();
		/// <summary>
		/// the application toolbar image list
		/// </summary>
		///
		private static readonly ImageList s_ImageList = new ImageList();
		/// <summary>
		/// the version
		/// </summary>
		///
		private static readonly C1Version s_version = new C1Version();
		/// <summary>
		/// the edition information
		/// </summary>
		///
		private static readonly EditionInfo s_edition = new EditionInfo();
		/// <summary>
		/// internal use only, since friends regions does not work...
		/// </summary>
		///
		internal static EditionInfo Edition
		{
			get
			{
				return s_edition;
			}
		}
		/// <summary>
		/// the application's own licence component; made with the class, so its licence state is read
		/// before anything asks it
		/// </summary>
		internal static readonly A.TA a_ = new A.TA();
		internal static A.TA ApplicationInformation
		{
			get
			{
				return a_;
			}
		}
		/// <summary>
		/// version
		/// </summary>
		/// 
		public static C1Version Version
		{
			get
			{
				return s_version;
			}
		}
		/// <summary>
		/// sets a special edition.
		/// </summary>
		/// <param name="key">the key</param>
		/// <param name="name">the name</param>
		/// 
		/// <remarks>
		/// This function should not be used.
		/// Special editions are a matter of licence management.
		/// </remarks>
		public static void SetSpecialEdition(string key, string name)
		{
			// Null-guard on a readonly field initialised at type load; the forwarded call does
			// nothing when no edition object exists.
			if(s_edition != null) s_edition.SetSpecialEdition(key, name);
		}
		/// <summary>
		/// title bar
		/// </summary>
		/// 
		public static string GetTitleBar
		{
			get
			{
				try
				{
					// The licence text is built with company prefix and with special-edition
					// suppression, so a special edition shows no bracketed suffix in the caption.
					string licText = GetLicenceText(true, true);
					// With no active document the caption is the product caption followed by three
					// spaces and the licence text, which may be empty and leave trailing blanks.
					if(ActiveDocument == null)
					{
						return Brivelin.PrilaZo.VersionResources.Caption + "   " + licText;
					}
					// An empty licence text drops the bracketed suffix entirely, giving for
					// example "Caption - Drawing1".
					if(licText == string.Empty)
					{
						// Unsaved documents have no file name, so the document name is shown
						// instead of a path.
						if(ActiveDocument.DocumentFileName == null || ActiveDocument.DocumentFileName.Length == 0)
						{
							return string.Format("{0} - {1}", Brivelin.PrilaZo.VersionResources.Caption, ActiveDocument.DocumentName);
						}
						return string.Format("{0} - {1}", Brivelin.PrilaZo.VersionResources.Caption, ActiveDocument.DocumentFileName);
					}
					// With a licence text the result looks like "Caption - Drawing1  [Demo]", two
					// spaces before the bracket.
					if(ActiveDocument.DocumentFileName == null || ActiveDocument.DocumentFileName.Length == 0)
					{
						return string.Format("{0} - {1}  [{2}]", Brivelin.PrilaZo.VersionResources.Caption, ActiveDocument.DocumentName, licText);
					}
					return string.Format("{0} - {1}  [{2}]", Brivelin.PrilaZo.VersionResources.Caption, ActiveDocument.DocumentFileName, licText);
				}
				catch(Exception ex)
				{
					// Any failure while composing the title falls back to the bare caption so the
					// title bar is never left unset.
					Logging.Log(null, ex.StackTrace, LoggingType.Error);
					return Brivelin.PrilaZo.VersionResources.Caption;
				}
			}
		}
		/// <summary>
		/// the licence text
		/// </summary>
		/// <param name="withLicenceCompany">if true, prepend licence company description</param>
		/// <param name="withSpecialedition">if true, suppress specialedition texts</param>
		/// <returns>the licence text</returns>
		/// 
		public static string GetLicenceText(bool withLicenceCompany, bool withSpecialedition)
		{
			string licString = string.Empty;

			// Passing withSpecialedition as true hides all licence text while a special edition is
			// set; passing false always evaluates the licence state.
			if(!withSpecialedition || EditionInfo.SpecialEdition == null)
			{
				// The order matters: viewer wins over demo, and demo wins over the company
				// licence, so only one label is ever produced.
				if(Version.IsViewer)
				{
					licString = ResourceHelper.GetString("StringViewer");
				}
				else if(Version.IsDemo)
				{
					licString = ResourceHelper.GetString("StringDemo");
				}
				else if(!Version.WithHardlock)
				{
					if(Version.LicenceCompany != null)
					{
						if(Version.LicenceCompany.Length > 0)
						{
							string licText = string.Empty;
							if(withLicenceCompany)
							{
								// The prefix is separated from the company by exactly one space.
								licText = ResourceHelper.GetString("StringLicencedForNoComma")+ " ";
							}
							licString = licText + Version.LicenceCompany;

							if(Version.LicenceNumber != null)
							{
								if(Version.LicenceNumber.Length > 0)
								{
									// The opening bracket is appended without a closing one, e.g.
									// "Licensed for X  (123".
									licString += "  (" + Version.LicenceNumber;
								}
							}
						}
					}
				}
			}
			return licString;
		}
		/// <summary>
		/// application guid
		/// </summary>
		/// 
		public static Guid AppGuid
		{
			get
			{
				// Fixed identifier of the application; changing it breaks anything keyed on this
				// value.
				return new Guid("4F0FFCD3-8B87-43a9-A6C8-63990A86F078");
			}
		}
		/// <summary>
		/// the shared document manager
		/// </summary>
		///
		public static IDocumentManager DocManager
		{
			get
			{
				return s_docManager;
			}
		}
		/// <summary>
		/// the general document list
		/// </summary>
		///
		public static ArrayList DocList
		{
			get
			{
				return s_docList;
			}
		}
		/// <summary>
		/// shared copy buffer
		/// </summary>
		/// 
		public static BaseObjectCollList CopyBuffer
		{
			get
			{
				return s_copyBuffer;
			}
		}
		/// <summary>
		/// all current properties used by the application. Clients may use this list
		/// and directly call ObjectProperties.ApplyValues, ObjectProperties.ReadValues, and
		/// ObjectProperties.WriteValues
		/// </summary>
		///
		public static BasePropertiesCollection BaseProps
		{
			get
			{
				return s_basePropertiesCollection;
			}
		}
		/// <summary>
		/// returns an unmodifiable collection of available categories to insert new base objects.
		/// </summary>
		///
		public static StringObjectDictionary CategoryDict
		{
			get
			{
				// Callers receive a read-only wrapper, so categories can only be added through
				// RegisterBaseObjectType.
				return StringObjectDictionary.ReadOnly(s_categoryDict);
			}
		}
		/// <summary>
		/// returns internally used base object - base object parents list. This list is used
		/// by the framework to determine if an object class (derived from BaseObject) can be
		/// instantiated through a building tool.
		/// </summary>
		///
		public static BaseDictionary<Type, Type> InternalDict
		{
			get
			{
				return s_internalDict;
			}
		}
		/// <summary>
		/// return the MDI parent window, to be used as a Win32 owner window for dialogs with a parent
		/// window, like MessageBox.Show
		/// </summary>
		///
		public static IMDIParent MDIParent
		{
			get
			{
				return s_mdiParent;
			}
			set
			{
				// The MDI parent can be assigned once; a second assignment throws even when the
				// same value is passed again.
				if(s_mdiParent != null)
				{
					throw new BaseInvalidOperationException(String.Format(ResourceHelper.GetString("StringHasAlreadyBeenAssigned"), "MDIParent"));
				}
				s_mdiParent = value;
			}
		}
		/// <summary>
		/// the MDI parent window
		/// </summary>
		///
		/// <remarks>
		/// This can be used as an owner window for dialogs shown by MessageBox.Show
		/// </remarks>
		public static IWin32Window MDIWindow
		{
			// Null when no parent is set or the parent is not a Win32 window.
			get	{return s_mdiParent as IWin32Window;}
		}
		/// <summary>
		/// the MDI parent window
		/// </summary>
		///
		/// <remarks>
		/// This can be used when showing a form that really needs the form reference (such as for
		/// ShowDialog)
		/// </remarks>
		public static Form MDIForm
		{
			get {return s_mdiParent as Form;}
		}
		/// <summary>
		/// returns the plug-in host
		/// </summary>
		///
		public static DalraVelHost PlugInHost
		{
			get
			{
				return s_plugInHost;
			}
		}
		/// <summary>
		/// returns the active view
		/// </summary>
		///
		public static IView ActiveView
		{
			get
			{
				// Null while no MDI parent has been assigned, for instance during start-up.
				if(s_mdiParent == null)
				{
					return null;
				}
				Form mdiForm = MDIForm;
				if(mdiForm == null)
				{
					return null;
				}
				return mdiForm.ActiveMdiChild as IView;
			}
		}
		/// <summary>
		/// return the active viewmap
		/// </summary>
		///
		public static IViewMap ActiveViewMap
		{
			get
			{
				IView view = ActiveView;
				if(view == null)
				{
					return null;
				}
				return view.ViewMap;
			}
		}
		/// <summary>
		/// return active viewman
		/// </summary>
		///
		public static ViewMan ActiveViewMan
		{
			get
			{
				IViewMap viewMap = ActiveViewMap;
				if(viewMap == null)
				{
					return null;
				}
				return viewMap.ViewMan;
			}
		}
		/// <summary>
		/// return the active foil
		/// </summary>
		///
		public static BFoil ActiveFoil
		{
			get
			{
				IViewMap viewMap = ActiveViewMap;
				if(viewMap == null)
				{
					return null;
				}
				return viewMap.ActiveFoil;
			}
		}
		/// <summary>
		/// return the active document
		/// </summary>
		///
		public static Document ActiveDocument
		{
			get
			{
				// An explicitly tracked document set in OnMdiChildActivate takes precedence over
				// the active MDI child.
				if(s_activeDocument != null)
				{
					return s_activeDocument;
				}
				// An empty document list means no document, even if a view happens to be active.
				if(s_docList.Count == 0)
				{
					return null;
				}
				IView view = ActiveView;
				if(view == null)
				{
					return null;
				}
				return view.Document;
			}
		}
		/// <summary>
		/// get/sets the statusbar text
		/// </summary>
		///
		public static string StatusbarText
		{
			get
			{
				if(s_mdiParent == null)
				{
					return "";
				}
				return s_mdiParent.StatusText;
			}
			set
			{
				if(s_mdiParent == null)
				{
					return;
				}
				s_mdiParent.StatusText = value;
			}
		}
		/// <summary>
		/// get/set the coordinates
		/// </summary>
		///
		public static string StatusbarCoord
		{
			get
			{
				if(s_mdiParent == null)
				{
					return "";
				}
				return s_mdiParent.StatusCoord;
			}
			set
			{
				if(s_mdiParent == null)
				{
					return;
				}
				s_mdiParent.StatusCoord = value;
			}
		}
		/// <summary>
		/// returns the print document
		/// </summary>
		///
		public static PrintDocument PrintDocument
		{
			get
			{
				if(s_mdiParent == null)
				{
					return null;
				}
				return s_mdiParent.PrintDocument;
			}
		}
		/// <summary>
		/// returns true, if we are currently printing
		/// </summary>
		///
		public static bool IsPrinting
		{
			get
			{
				// Reads the public property rather than the field; both give the same value.
				if(MDIParent == null || MDIParent.PrintDocument == null)
				{
					return false;
				}
				return MDIParent.PrintDocument.IsPrinting;
			}
		}
		/// <summary>
		/// options control dictionary
		/// </summary>
		///
		public static BaseDictionary<Type, string> OptionsControlTools
		{
			get
			{
				return s_optionsControlDict;
			}
		}
		/// <summary>
		/// return application settings
		/// </summary>
		///
		public static AppSettings Settings
		{
			get	{return s_settings;}
		}
		/// <summary>
		/// return visual settings
		/// </summary>
		///
		public static VisuSettings VisuSettings
		{
			get	{return s_visuSettings;}
		}
		/// <summary>
		/// returns the default radial grid, created via the preferences dialog
		/// </summary>
		///
		public static V2DGridRadial RadialGrid
		{
			get	{return s_radialGrid;}
		}
		/// <summary>
		/// returns the default first length
		/// </summary>
		///
		public static Unit DefaultLengthUnit
		{
			get
			{
				try
				{
					// Index 1 holds the first length unit, so at least two units are required
					// before the settings list is used.
					if(s_settings.Unit != null && s_settings.Unit.Units != null && s_settings.Unit.Units.Length > 1)
					{
						return s_settings.Unit.Units[1];
					}
					// Falls back to the global unit table when settings are not loaded or hold
					// fewer than two units.
					return GlobalConfig.Units[1];
				}
				catch(Exception ex)
				{
					// Any failure is logged and null returned, so callers such as
					// SetCurrentCoordinates must run after initialisation.
					Logging.Log(null, "application not initialized", ex, LoggingType.Error);
				}
				return null;
			}
		}
		/// <summary>
		/// returns the thread controller
		/// </summary>
		/// 
		public static ThreadController ThreadController
		{
			get {return s_threadController;}
		}
		/// <summary>
		/// initialize core types and functions
		/// </summary>
		///
		public static void Initialize()
		{
			// initialize text variables
			InitializeCoreTextVariables();
			// specialized tools
			ToolPlaceObject.SpecializedToolTypes[FileTypeCategory.Unspecified] = typeof(ToolPlaceObject);
			// tool options controls
			RegisterOptionsControlTool(typeof(ToolPlaceSymbol), ResourceHelper.GetString("StringNewSymbol"));
			// RegisterOptionsControlTool throws on duplicates, so Initialize must be called only
			// once.
			RegisterOptionsControlTool(typeof(ToolPlaceObject), ResourceHelper.GetString("StringNewObject"));
		}
		/// <summary>
		/// initializes core tools
		/// </summary>
		///
		public static void InitializeCoreTools()
		{
			// Image properties are set before adding images so each bitmap is stored with 32-bit
			// depth and transparency.
			s_ImageList.ColorDepth = ColorDepth.Depth32Bit;
			s_ImageList.TransparentColor = Color.Transparent;
			// The move image serves as the category button image; the returned indices are used by
			// the tools below.
			int toolImageIndex = s_ImageList.Images.Add(ResourceHelper.LoadBitmap("Modify.ToolbarIDB_TOOL_MOVE.png"), Color.Transparent);
			int toolImageIndex2 = s_ImageList.Images.Add(ResourceHelper.LoadBitmap("Modify.ToolbarIDB_TOOL_SELECT.png"), Color.Transparent);
			int toolImageIndex3 = s_ImageList.Images.Add(ResourceHelper.LoadBitmap("Modify.ToolbarIDB_TOOL_DELETE.png"), Color.Transparent);
			int toolImageIndex4 = s_ImageList.Images.Add(ResourceHelper.LoadBitmap("Modify.ToolbarIDB_TOOL_CLOSEVIEWS.png"), Color.Transparent);
			ToolsData moveTool = new ToolsData(ResourceHelper.GetGuid("IDM_SELECT_WIZARD"));
			moveTool.ToolType = ToolsData.TypeOfTool.PushButton;
			moveTool.ToolName = ResourceHelper.GetString("StringObjectSelection");
			moveTool.ToolTipText = moveTool.ToolName;
			moveTool.ToolImageIndex = toolImageIndex2;
			moveTool.ToolClickHandler = new ToolClickEventHandler(SelectWizard.OnSelectWizard);
			// All three modification tools share the same category name, image index and image
			// list, so they appear in one category.
			ModificationToolbarAddTool(ResourceHelper.GetString("StringModification"), toolImageIndex, s_ImageList, moveTool);
			ToolsData deleteTool = new ToolsData(ResourceHelper.GetGuid("IDM_DELETE_WIZARD"));
			deleteTool.ToolType = ToolsData.TypeOfTool.PushButton;
			deleteTool.ToolName = ResourceHelper.GetString("StringDeleteWizard");
			deleteTool.ToolTipText = deleteTool.ToolName;
			deleteTool.ToolImageIndex = toolImageIndex3;
			deleteTool.ToolClickHandler = new ToolClickEventHandler(DeleteWizard.OnDeleteWizard);
			ModificationToolbarAddTool(ResourceHelper.GetString("StringModification"), toolImageIndex, s_ImageList, deleteTool);
			ToolsData closeTool = new ToolsData(ResourceHelper.GetGuid("IDM_CLOSE_VIEWS_WIZARD"));
			closeTool.ToolType = ToolsData.TypeOfTool.PushButton;
			closeTool.ToolName = ResourceHelper.GetString("StringCloseViewsWizard");
			closeTool.ToolTipText = closeTool.ToolName;
			closeTool.ToolImageIndex = toolImageIndex4;
			closeTool.ToolClickHandler = new ToolClickEventHandler(CloseViewsWizard.OnCloseViewsWizard);
			ModificationToolbarAddTool(ResourceHelper.GetString("StringModification"), toolImageIndex, s_ImageList, closeTool);
			// Views tools carry index -1 because their image is passed directly to the toolbar and
			// menu instead.
			ToolsData graphicsView = new ToolsData(ResourceHelper.GetGuid("IDM_NEW_GRAPHICS_VIEW"));
			graphicsView.ToolType = ToolsData.TypeOfTool.PushButton;
			graphicsView.ToolName = ResourceHelper.GetString("StringNewGraphicsViewWindow");
			graphicsView.ToolTipText = graphicsView.ToolName;
			graphicsView.ToolImageIndex = -1;
			graphicsView.ToolClickHandler = new ToolClickEventHandler(s_docManager.NewGraphicsView);
			Image graphicsViewImage = ResourceHelper.LoadBitmap("Document.Views.ToolbarIDB_VIEWS.png");
			// s_mdiParent is dereferenced without a check, so MDIParent must be assigned before
			// InitializeCoreTools runs; the last argument is the position in the toolbar.
			s_mdiParent.ToolbarAddTool(ApplicationToolbars.Window, graphicsViewImage, graphicsView, 3);
			s_mdiParent.MenuebarAddTool(ApplicationMenubarEntry.views, graphicsViewImage, graphicsView, 3);
			ToolsData perspectiveView = new ToolsData(ResourceHelper.GetGuid("IDM_NEW_PERSPECTIVE_VIEW"));
			perspectiveView.ToolType = ToolsData.TypeOfTool.PushButton;
			perspectiveView.ToolName = ResourceHelper.GetString("StringNewPerspectiveView");
			perspectiveView.ToolTipText = perspectiveView.ToolName;
			perspectiveView.ToolImageIndex = -1;
			perspectiveView.ToolClickHandler = new ToolClickEventHandler(s_docManager.NewPerspectiveView);
			Image perspectiveViewImage = ResourceHelper.LoadBitmap("Document.Views.ToolbarIDB_VIEWS3D.png");
			s_mdiParent.ToolbarAddTool(ApplicationToolbars.Window, perspectiveViewImage, perspectiveView, 4);
		}
		/// <summary>
		/// activate all viewmen that are disabled due to an active WaitCursor
		/// </summary>
		///
		public static void Reanimate()
		{
			// Re-enables view managers in every open document, not only the active one.
			foreach(Document doc in s_docList)
			{
				if(doc != null)
				{
					doc.EnableAllViewMans(true);
				}
			}
			Document activeDocument = ActiveDocument;
			if(activeDocument != null)
			{
				// Running tools are aborted and selection mode restored so the user is returned to
				// a neutral state.
				activeDocument.ToolStack.AbortAllTools();
				MDIParent.SetSelectionMode(true);
			}
		}
		/// <summary>
		/// regsiter base object type
		/// </summary>
		/// <param name="category">the category</param>
		/// <param name="baseObjectType">the type of the base object</param>
		///<param name="baseObjectName">the name of the base object</param>
		///
		public static void RegisterBaseObjectType(string category, Type baseObjectType, string baseObjectName)
		{
			if(category == null)
			{
				throw new BaseArgumentNullException("category");
			}
			if(baseObjectType == null)
			{
				throw new BaseArgumentNullException("baseObjectType");
			}
			if(baseObjectName == null)
			{
				throw new BaseArgumentNullException("baseObjectName");
			}
			// internal dictionary: category <-> base object  type/name
			int categoryIndex = s_categoryDict.IndexOfKey(category);
			// A new category creates its own type-to-name dictionary holding the first type.
			if(categoryIndex < 0)
			{
				// create new type-string dictionary for this category
				TypeStringDictionary dict = new TypeStringDictionary();
				dict.Add(baseObjectType, baseObjectName);
				int ix = s_categoryDict.Add(category, dict);
			}
			else
			{
				// add to existing type-string dictionary for this category
				TypeStringDictionary dict = s_categoryDict.GetByIndex(categoryIndex) as TypeStringDictionary;
				// An entry that is not a TypeStringDictionary is ignored and the type is silently
				// not registered.
				if(dict != null)
				{
					dict.Add(baseObjectType, baseObjectName);
				}
			}
		}

		/// <summary>
		/// regsiter internal base object type
		/// </summary>
		/// <param name="baseObjectType">the type of the base object</param>
		/// <param name="parentObjectType">the type of the parent of this base object</param>
		///
		/// <remarks>
		/// Internal base objects are instantiated by another (parent) base object.
		/// </remarks>
		public static void RegisterInternalBaseObjectType(Type baseObjectType, Type parentObjectType)
		{
			if(baseObjectType == null)
			{
				throw new BaseArgumentNullException("baseObjectType");
			}
			// A type may have only one parent registration; re-registering throws. A null parent
			// type is accepted.
			if(s_internalDict.ContainsKey(baseObjectType))
			{
				throw new BaseArgumentException("StringInternalBaseObjectTypeAlreadyRegistered", "baseObjectType");
			}
			s_internalDict.Add(baseObjectType, parentObjectType);
		}
		/// <summary>
		/// register core base object type + name pairs
		/// </summary>
		///
		public static void RegisterCoreBaseObjectTypes()
		{
			string graphics2D = ResourceHelper.GetString("StringGraphics2D");
			string graphics3D = ResourceHelper.GetString("StringGraphics3D");
			string guides = ResourceHelper.GetString("StringGuides");
			string measurements = ResourceHelper.GetString("StringMeasurements");

			RegisterBaseObjectType(graphics2D, typeof(BaseArc), ResourceHelper.GetString("StringArc"));
			RegisterBaseObjectType(graphics2D, typeof(BaseCircle), ResourceHelper.GetString("StringCircle"));
			RegisterBaseObjectType(graphics2D, typeof(BaseEllipse), ResourceHelper.GetString("StringEllipse"));
			RegisterBaseObjectType(graphics2D, typeof(BaseImage), ResourceHelper.GetString("StringImage"));
			RegisterBaseObjectType(graphics2D, typeof(BaseLine), ResourceHelper.GetString("StringLine"));
			RegisterBaseObjectType(graphics2D, typeof(BaseMultiLines), ResourceHelper.GetString("StringMultiLines"));
			RegisterBaseObjectType(graphics2D, typeof(BasePoint), ResourceHelper.GetString("StringPoint"));
			RegisterBaseObjectType(graphics2D, typeof(BasePoly), ResourceHelper.GetString("StringPolygon"));
			RegisterBaseObjectType(graphics2D, typeof(BasePolyEx), ResourceHelper.GetString("StringPolygonEx"));
			RegisterBaseObjectType(graphics2D, typeof(BaseRect), ResourceHelper.GetString("StringRectangle"));
			RegisterBaseObjectType(graphics2D, typeof(BSymbol), ResourceHelper.GetString("StringSymbol"));
			RegisterBaseObjectType(graphics2D, typeof(BText), ResourceHelper.GetString("StringText"));
			RegisterBaseObjectType(graphics2D, typeof(BChildTextLabel), ResourceHelper.GetString("StringChildTextLabel"));

			RegisterBaseObjectType(graphics3D, typeof(BMeshObject), ResourceHelper.GetString("StringMeshObject"));

			RegisterBaseObjectType(guides, typeof(BGuide), ResourceHelper.GetString("StringGuide"));
			RegisterBaseObjectType(guides, typeof(BGridRectangular), ResourceHelper.GetString("StringRectangularGrid"));
			RegisterBaseObjectType(guides, typeof(BSection), ResourceHelper.GetString("StringSection"));
			RegisterBaseObjectType(guides, typeof(BSectionText), ResourceHelper.GetString("StringSectionText"));
			RegisterBaseObjectType(guides, typeof(BOrigin), ResourceHelper.GetString("StringOrigin"));
			RegisterBaseObjectType(guides, typeof(BNorthArrow), ResourceHelper.GetString("StringNorthArrow"));
			RegisterBaseObjectType(guides, typeof(BGuide3D), ResourceHelper.GetString("StringGuide3D"));

			RegisterBaseObjectType(measurements, typeof(BMeasure), ResourceHelper.GetString("StringMeasure"));
			RegisterBaseObjectType(measurements, typeof(BMeasure3D), ResourceHelper.GetString("StringMeasure3D"));
			RegisterBaseObjectType(measurements, typeof(BMeasureText), ResourceHelper.GetString("StringMeasureText"));

			// The measure line is created only through its parent measure, so it is registered as
			// internal rather than in a category.
			RegisterInternalBaseObjectType(typeof(BMeasureLine), typeof(BMeasure));
		}
		/// <summary>
		/// A text of the core's hidden-string table, read through the same table as A.UA.L.
		/// </summary>
		internal static string GetId(int id)
		{
			return A.UA.L(id);
		}
		/// <summary>
		/// returns the registered name of a base type
		/// </summary>
		/// <param name="baseObjectType">the base type</param>
		/// <returns>the name (null if base type has not been registered)</returns>
		/// 
		public static string GetRegisteredBaseObjectName(Type baseObjectType)
		{
			// Linear search across all categories; the first match wins if a type is registered in
			// several categories.
			foreach(StringObjectPair pair in s_categoryDict)
			{
				if(pair.Key != null && pair.Value != null)
				{
					TypeStringDictionary dict = pair.Value as TypeStringDictionary;
					if(dict != null)
					{
						foreach(TypeStringPair typeStrPair in dict)
						{
							if(typeStrPair.Key != null && typeStrPair.Value != null)
							{
								if(typeStrPair.Key == baseObjectType)
								{
									return typeStrPair.Value;
								}
							}
						}
					}
				}
			}
			return null;
		}
		/// <summary>
		/// register a base property object
		/// </summary>
		/// <param name="baseProps">the base property</param>
		///
		public static void RegisterBasePropertiesObject(BaseProperties baseProps)
		{
			if(baseProps == null)
			{
				throw new BaseArgumentNullException("baseProps");
			}
			// if we have a dialog controller, read defaults
			ICyDialogDefaultsProvider iDefaults = baseProps as ICyDialogDefaultsProvider;
			if(iDefaults != null)
			{
				// First tries the defaults stored without the flag set to false; when that returns
				// false it reads again with the default-argument constructor.
				if(!iDefaults.ReadDefaults(new CyDialogDefaultsEventArgs(baseProps, false)))
				{
					iDefaults.ReadDefaults(new CyDialogDefaultsEventArgs(baseProps));
				}
			}
			// Registered after defaults are read so the collection holds initialised values.
			BaseProps.Add(baseProps);
		}
		/// <summary>
		/// register core base properties
		/// </summary>
		///
		public static void RegisterCoreBaseProperties()
		{
			RegisterBasePropertiesObject(new GuideProperties());
			RegisterBasePropertiesObject(new MeasureProperties(MeasureType.Single));
			RegisterBasePropertiesObject(new MeasureProperties(MeasureType.MultiAuto));
			RegisterBasePropertiesObject(new MeasureProperties(MeasureType.MultiNPoints));
			RegisterBasePropertiesObject(new MeasureProperties(MeasureType.Height1));
			RegisterBasePropertiesObject(new MeasureProperties(MeasureType.Height2));
			// Cumulative measures use their own properties class but share the registration path.
			RegisterBasePropertiesObject(new MeasureCumulativeProperties(MeasureType.CumulativeAuto));
			RegisterBasePropertiesObject(new MeasureCumulativeProperties(MeasureType.CumulativeNPoints));
			RegisterBasePropertiesObject(new MeasuringProperties());
			// Text and child text label each have a TextProperties entry keyed by their type with
			// index 0.
			RegisterBasePropertiesObject(new TextProperties(typeof(BText), 0));
			RegisterBasePropertiesObject(new ChildTextLabelProperties());
			RegisterBasePropertiesObject(new TextProperties(typeof(BChildTextLabel), 0));
			RegisterBasePropertiesObject(new SectionProperties(typeof(BSection), 0));
		}
		/// <summary>
		/// registers an options control tool
		/// </summary>
		/// <param name="toolType">the type</param>
		/// <param name="localizedName">the localized tool name</param>
		///
		public static void RegisterOptionsControlTool(Type toolType, string localizedName)
		{
			if(toolType == null)
			{
				throw new BaseArgumentNullException("toolType");
			}
			// Duplicate tool types throw instead of replacing the localized name.
			if(s_optionsControlDict.ContainsKey(toolType))
			{
				throw new BaseArgumentException("StringOptionsControlToolAlreadyRegistered", "toolType");
			}
			s_optionsControlDict.Add(toolType, localizedName);
		}
		/// <summary>
		/// add a plugin menu entry
		/// </summary>
		/// <param name="menuEntry">the menu entry</param>
		///
		public static void AddPlugInMenuEntry(PlugInMenuEntry menuEntry)
		{
			if(menuEntry == null)
			{
				throw new BaseArgumentNullException("menuEntry");
			}
			// Menu and toolbar calls below become no-ops when no MDI parent exists, while argument
			// checks still throw.
			if(s_mdiParent != null)
			{
				s_mdiParent.AddPlugInMenuEntry(menuEntry);
			}
		}
		/// <summary>
		/// Add a tool to the VariousModification toolbar.
		///
		/// This method LEAVES image list, category name and menu entry numbers
		/// unchanged! If any of the parameters needs to be changed, just pass
		/// the appropriate numbers/objects.
		/// </summary>
		/// <param name="categoryName">new category name</param>
		/// <param name="categoryImageIndex">image index for new button</param>
		/// <param name="categoryImages">the image list for the new category</param>
		/// <param name="tool">the new tool</param>
		///
		public static void ModificationToolbarAddTool(string categoryName, int categoryImageIndex, ImageList categoryImages, ToolsData tool)
		{
			if(s_mdiParent != null)
			{
				s_mdiParent.ModificationToolbarAddTool(categoryName, categoryImageIndex, categoryImages, tool);
			}
		}
		/// <summary>
		/// select a category in the VariousModification toobar to make the contained
		/// tools active
		/// </summary>
		/// <param name="categoryName">the category name</param>
		///
		public static void ModificationToolbarSelectCategory(string categoryName)
		{
			if(s_mdiParent != null)
			{
				s_mdiParent.ModificationToolbarSelectCategory(categoryName);
			}
		}
		/// <summary>
		/// add a menu to the main app's menu
		/// </summary>
		/// <param name="menuID">the select menu id</param>
		/// <param name="menuText">the label of the menu in the menu bar</param>
		/// <param name="menuImage">the image for the menu in the menu bar</param>
		/// 
		public static void PlugInMenubarAddMenu(Guid menuID, string menuText, Image menuImage)
		{
			if(menuID == Guid.Empty)
			{
				throw new BaseArgumentException("StringIdentifierRequired", "menuID");
			}
			if(menuText == null || menuText.Length == 0)
			{
				throw new BaseArgumentException("StringMenuTextRequired", "menuText");
			}
			if(s_mdiParent != null)
			{
				s_mdiParent.PlugInMenubarAddMenu(menuID, menuText, menuImage);
			}
		}
		/// <summary>
		/// remove a plugin menu from the menu bar
		/// </summary>
		/// <param name="menuID">the select menu id</param>
		/// 
		public static void PlugInMenubarRemoveMenu(Guid menuID)
		{
			if(menuID == Guid.Empty)
			{
				throw new BaseArgumentException("StringIdentifierRequired", "menuID");
			}
			if(s_mdiParent != null)
			{
				s_mdiParent.PlugInMenubarRemoveMenu(menuID);
			}
		}
		/// <summary>
		/// adds a list of menu entries to the given menu
		/// </summary>
		/// <param name="menuID">the menu id</param>
		/// <param name="entryImages">the image list for the menu</param>
		/// <param name="menuEntryList">the list of menu entries</param>
		/// 
		public static void PlugInMenubarAddMenuEntries(Guid menuID, ImageList entryImages, MenuEntryList menuEntryList)
		{
			if(menuID == Guid.Empty)
			{
				throw new BaseArgumentException("StringIdentifierRequired", "menuID");
			}
			if(entryImages == null)
			{
				throw new BaseArgumentNullException("entryImages");
			}
			if(menuEntryList == null)
			{
				throw new BaseArgumentNullException("menuEntryList");
			}
			if(s_mdiParent != null)
			{
				s_mdiParent.PlugInMenubarAddMenuEntries(menuID, entryImages, menuEntryList);
			}

		}
		/// <summary>
		/// remove an menu entry from the given menu
		/// </summary>
		/// <param name="menuID">the menu id</param>
		/// <param name="menuEntryID">the menu entry id</param>
		/// 
		public static void PlugInMenubarRemoveEntry(Guid menuID, Guid menuEntryID)
		{
			if(menuID == Guid.Empty)
			{
				throw new BaseArgumentException("StringIdentifierRequired", "menuID");
			}
			if(menuEntryID == Guid.Empty)
			{
				throw new BaseArgumentException("StringIdentifierRequired", "menuEntryID");
			}
			if(s_mdiParent != null)
			{
				s_mdiParent.PlugInMenubarRemoveEntry(menuID, menuEntryID);
			}
		}
		/// <summary>
		/// enable/disable a menu entry from the given menu
		/// </summary>
		/// <param name="menuID">the menu id</param>
		/// <param name="menuEntryID">the menu entry id</param>
		/// <param name="enable">enable if true</param>
		/// 
		public static void PlugInMenubarEnableEntry(Guid menuID, Guid menuEntryID, bool enable)
		{
			if(menuID == Guid.Empty)
			{
				throw new BaseArgumentException("StringIdentifierRequired", "menuID");
			}
			if(menuEntryID == Guid.Empty)
			{
				throw new BaseArgumentException("StringIdentifierRequired", "menuEntryID");
			}
			if(s_mdiParent != null)
			{
				s_mdiParent.PlugInMenubarEnableEntry(menuID, menuEntryID, enable);
			}
		}
		/// <summary>
		/// make sure the plug-in host find all PlugIn's in the plugins folder
		/// </summary>
		///
		public static void CollectPlugIns()
		{
			// The host field is readonly and always initialised, so these guards always pass.
			if(s_plugInHost != null)
			{
				s_plugInHost.CollectPlugIns();
			}
		}
		/// <summary>
		/// initializes loaded plug-ins
		/// </summary>
		///
		public static void InitializePlugIns()
		{
			if(s_plugInHost != null)
			{
				s_plugInHost.InitializePlugIns();
			}
		}
		/// <summary>
		/// finalizes loaded plug-ins
		/// </summary>
		///
		public static void FinalizePlugIns()
		{
			if(s_plugInHost != null)
			{
				s_plugInHost.FinalizePlugIns();
			}
		}
		/// <summary>
		/// reports errors that occurred while loading plug-ins
		/// </summary>
		///
		public static void ReportPlugInsLoadErrors()
		{
			if(s_plugInHost != null)
			{
				s_plugInHost.ReportPlugInsLoadErrors();
			}
		}
		/// <summary>
		/// notify all PlugIns that the application is closing
		/// </summary>
		/// <param name="e">the event reference</param>
		///
		public static void NotifyPlugInsApplicationClosing(CancelEventArgs e)
		{
			if(s_plugInHost != null)
			{
				s_plugInHost.OnApplicationClosing(e);
			}
		}
		/// <summary>
		/// causes the PlugInHost to invoke the MDIParentTool method in all installed plug-ins
		/// </summary>
		/// <param name="args">the args to be forwarded to the plug-ins</param>
		///
		public static void FireMDIParentTool(MDIParentToolEventHandlerArgs args)
		{
			if(s_plugInHost != null)
			{
				s_plugInHost.OnMDIParentTool(args);
			}
		}
		/// <summary>
		/// adds a string to the undo list
		/// </summary>
		/// <param name="undoText">the text</param>
		///
		public static void AddToUndoListBox(string undoText)
		{
			if(s_mdiParent != null)
			{
				s_mdiParent.AddToUndoListBox(undoText);
			}
		}
		/// <summary>
		/// adds a string to the redo list
		/// </summary>
		/// <param name="redoText">the text</param>
		///
		public static void AddToRedoListBox(string redoText)
		{
			if(s_mdiParent != null)
			{
				s_mdiParent.AddToRedoListBox(redoText);
			}
		}
		/// <summary>
		/// remove a string from the undo list
		/// </summary>
		/// <param name="index">the index of the string</param>
		///
		public static void RemoveFromUndoListBox(int index)
		{
			if(s_mdiParent != null)
			{
				s_mdiParent.RemoveFromUndoListBox(index);
			}
		}
		/// <summary>
		/// remove a string from the redo list
		/// </summary>
		/// <param name="index">the index of the string</param>
		///
		public static void RemoveFromRedoListBox(int index)
		{
			if(s_mdiParent != null)
			{
				s_mdiParent.RemoveFromRedoListBox(index);
			}
		}
		/// <summary>
		/// clear all strings from the undo list
		/// </summary>
		///
		public static void ClearUndoListBox()
		{
			if(s_mdiParent != null)
			{
				s_mdiParent.ClearUndoListBox();
			}
		}
		/// <summary>
		/// clear all strings from the redo list
		/// </summary>
		///
		public static void ClearRedoListBox()
		{
			if(s_mdiParent != null)
			{
				s_mdiParent.ClearRedoListBox();
			}
		}
		/// <summary>
		/// enables the undo toolbar button
		/// </summary>
		/// <param name="enabled">enable if true</param>
		///
		public static void EnableUndoButton(bool enabled)
		{
			if(s_mdiParent != null)
			{
				s_mdiParent.EnableUndoButton(enabled);
			}
		}
		/// <summary>
		/// sets the redo toolbar button in enabled/disabled state
		/// </summary>
		/// <param name="enabled">enable if true</param>
		///
		public static void EnableRedoButton(bool enabled)
		{
			if(s_mdiParent != null)
			{
				s_mdiParent.EnableRedoButton(enabled);
			}
		}
		/// <summary>
		/// creates a new graphics view
		/// </summary>
		/// <param name="document">the document for the view</param>
		/// <param name="viewMan">the viewman belonging to the view</param>
		/// <param name="activeFoil">the active foil of the view</param>
		/// <param name="fullscreen">if true, show fullscreen view</param>
		/// <returns>the new view (null if there is no mdi parent)</returns>
		///
		public static IView CreateView(Document document, ViewMan viewMan, BFoil activeFoil, bool fullscreen)
		{
			if(s_mdiParent != null)
			{
				return s_mdiParent.CreateView(document, viewMan, activeFoil, fullscreen);
			}
			return null;
		}
		/// <summary>
		/// call from mdi parent on activate view
		/// </summary>
		/// <param name="activeView">the active view</param>
		///
		public static void OnMdiChildActivate(IView activeView)
		{
			DocumentManager docManager = DocManager as DocumentManager;
			if(docManager != null)
			{
				if(activeView != null)
				{
					// The document-activated event fires only when the document changes; the
					// view-activated event fires on every activation.
					if(s_activeDocument != activeView.Document)
					{
						s_activeDocument = activeView.Document;
						docManager.FireActiveDocumentChanged(new DocumentEventArgs(s_activeDocument));
					}
					docManager.FireActiveViewChanged(new ViewEventArgs(activeView));
				}
			}
		}
		/// <summary>
		/// call from mdi parent when a view window is closing
		/// </summary>
		/// <param name="view">the view that is closing</param>
		/// <param name="eventArgs">the process event args</param>
		///
		public static void OnMdiChildClosing(IView view, CancelEventArgs eventArgs)
		{
			DocumentManager docManager = DocManager as DocumentManager;
			if(docManager != null)
			{
				// if the application is closing, there is no need to
				// ask about losing objects
				if(!MDIParent.IsApplicationClosing)
				{
					// if we are closing the document, there is also no need to
					// ask about losing objects
					if(!docManager.IsClosingDocument(view.Document))
					{
						// if we are loading the document, there is also no need to
						// ask about losing objects
						if(!DocumentLoader.IsClosingDocument(view.Document))
						{
							// if we are closing views, there is also no need to
							// ask about losing objects
							if(!CloseViewsWizard.IsClosingViews)
							{
								// Only objects on the view's own foil are lost when the view
								// closes, so the warning appears only when that foil holds
								// objects.
								if(view.ViewMap.ViewFoil.BaseObjectList.Count > 0)
								{
									if(MessageBox.Show(MDIWindow, ResourceHelper.GetString("StringClosingViewLosesGraphics"), view.ViewName, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.Cancel)
									{
										// Cancelling here stops the close before the save query
										// and the closing event.
										eventArgs.Cancel = true;
										return;
									}
								}
							}
						}
					}
				}
				// is this the last view displaying document
				if(view.Document.VisibleViewCount == 1)
				{
					if(DocumentManager.CheckDocSave(MDIWindow, view.Document) == DialogResult.Cancel)
					{
						eventArgs.Cancel = true;
						return;
					}
				}
				ViewCancelEventArgs viewEventArgs = new ViewCancelEventArgs(view);
				// Listeners of the closing event can still veto the close after the user has
				// agreed.
				docManager.FireViewClosing(viewEventArgs);
				if(viewEventArgs.Cancel)
				{
					eventArgs.Cancel = true;
					return;
				}
			}
		}
		/// <summary>
		/// callback from mdi parent when view window is closed
		/// </summary>
		/// <param name="view">the view that has been closed</param>
		///
		public static void OnMdiChildClosed(IView view)
		{
			DocumentManager docManager = DocManager as DocumentManager;
			if(docManager != null)
			{
				// The view is removed before the count check, so a count of zero means this was
				// the last visible view.
				view.Document.RemoveView(view);
				docManager.FireViewClosed(new ViewEventArgs(view));
				// if this was the last view, make sure to
				// delete the document, active references are destroyed as well
				if(view.Document.VisibleViewCount == 0)
				{
					// The cached active document is cleared before the document is destroyed so
					// ActiveDocument cannot return it.
					s_activeDocument = null;
					docManager.FromClosingDocument(view.Document);
				}
			}
		}
		/// <summary>
		/// file -> exit application
		/// </summary>
		/// <param name="eventArgs">the process event args</param>
		///
		public static void OnMdiParentClosing(CancelEventArgs eventArgs)
		{
			foreach(Document doc in s_docList)
			{
				// Each document is queried in list order; the first cancel stops the loop and the
				// remaining documents are not asked.
				if(DocumentManager.CheckDocSave(MDIWindow, doc) == DialogResult.Cancel)
				{
					eventArgs.Cancel = true;
					return;
				}
			}
		}
		/// <summary>
		/// activates a view if it is not active
		/// </summary>
		/// <param name="view">the view</param>
		///
		public static void ActivateView(IView view)
		{
			// Activating an already active view is skipped so no redundant activation events fire.
			if(view == null || ActiveView == view)
			{
				return;
			}
			view.ViewMap.ViewForm.Activate();
		}
		/// <summary>
		/// set current position
		/// </summary>
		/// <param name="coord">the coordinates</param>
		///
		public static void SetCurrentCoordinates(Vector3 coord)
		{
			// The null check on coordinates happens only when an MDI parent exists.
			if(s_mdiParent == null)
			{
				return;
			}
			if(coord == null)
			{
				throw new BaseArgumentNullException("coordinates");
			}
			Unit unit = DefaultLengthUnit;
			// Each axis is formatted with the default length unit, giving text like "1.00, 2.00,
			// 0.00".
			StatusbarCoord = string.Format("{0}, {1}, {2}", unit.FormatValue(coord.x, false), unit.FormatValue(coord.y, false), unit.FormatValue(coord.z, false));
		}
		/// <summary>
		/// initializes the options window used by tools (if not yet created) and returns
		/// a dialog that tools can use to create controls to be added to the options window
		/// </summary>
		/// <returns>the tool options window</returns>
		///
		public static ToolOptionsWindow InitToolOptionsWindow()
		{
			if(s_toolOptionsWindow == null)
			{
				// Created lazily and owned by the MDI form; the Closed handler clears the field so
				// the next call creates a new window.
				s_toolOptionsWindow = new ToolOptionsWindow();
				s_toolOptionsWindow.Owner = MDIWindow as Form;
				s_toolOptionsWindow.Closed += new EventHandler(s_toolOptionsWindow_Closed);
			}
			else
			{
				// A reused window is emptied so the calling tool can add its own controls.
				s_toolOptionsWindow.Controls.Clear();
			}
			return s_toolOptionsWindow;
		}
		/// <summary>
		/// handle close event for tool options window
		/// </summary>
		/// <param name="sender">the sender</param>
		/// <param name="e">the eventargse</param>
		///
		private static void s_toolOptionsWindow_Closed(object sender, EventArgs e)
		{
			s_toolOptionsWindow = null;
		}
		/// <summary>
		/// close tool options window, if open
		/// </summary>
		///
		public static void CloseToolOptionsWindow()
		{
			CloseToolOptionsWindow(false);
		}
		/// <summary>
		/// close tool options window, if open
		/// </summary>
		/// <param name="userClosed">if true, then this has been caused by the user, not by the tool itself</param>
		///
		public static void CloseToolOptionsWindow(bool userClosed)
		{
			if(s_toolOptionsWindow != null)
			{
				// A window already closing is not closed again; UserClosed is set first so close
				// handlers can read it.
				if(!s_toolOptionsWindow.BeingClosed)
				{
					s_toolOptionsWindow.UserClosed = userClosed;
					s_toolOptionsWindow.Close();
				}
			}
		}
		/// <summary>
		/// The component that keeps the program to one usage mode (the main program is then an
		/// editor only); none is set unless a part sets one.
		/// </summary>
		public static object UsageModeComponent { get; set; }

		/// <summary>
		/// returns true as long as the window is open
		/// </summary>
		///
		public static bool ShowingToolOptionsWindow
		{
			get
			{
				return s_toolOptionsWindow != null && !s_toolOptionsWindow.BeingClosed;
			}
		}
		/// <summary>
		/// initially read global defaults
		/// </summary>
		///
		public static void ReadGlobalDefaults()
		{
			// Defaults are read before the handlers are attached and the copies taken, so the
			// snapshots hold the loaded values.
			s_settings.ReadDefaults();
			s_visuSettings.ReadDefaults();
			s_settings.Grid.AppliedToObject += new CyUpdateDialogEventHandler(Grid_AppliedToObject);
			s_radialGrid = new V2DGridRadial(V2DObjectBehaviorFlags.Snapable);
			// The common snapshot is the baseline compared against in Common_AppliedToObject.
			s_commonSettings.CopyValuesFrom(s_settings.Common);
			s_settings.Common.AppliedToObject += new CyUpdateDialogEventHandler(Common_AppliedToObject);
			// A clone is kept so applied unit changes can be detected against a separate instance.
			s_unitSettings = (UnitSettings)s_settings.Unit.Clone();
			s_settings.Unit.AppliedToObject += new CyUpdateDialogEventHandler(Unit_AppliedToObject);
		}
		/// <summary>
		/// get Guid from a given string
		/// </summary>
		/// <param name="tool">the string</param>
		/// <returns>the Guid</returns>
		/// 
		/// <remarks>Usage only intended for simple debugging</remarks>
		public static Guid GetGuidFromTool(string tool)
		{
			try
			{
				return ResourceHelper.GetGuid(tool);
			}
			catch(Exception ex)
			{
				Logging.Log(null, ex.StackTrace, LoggingType.Error);
			}
			// Returns an empty Guid when the lookup fails.
			return Guid.Empty;
		}
		/// <summary>
		/// initializes core text variables
		/// </summary>
		///
		private static void InitializeCoreTextVariables()
		{
			TextVariableList list = DrawUtil.GlobalTextVariables;
			if(list == null)
			{
				return;
			}
			// Indices returned by Add are not used further.
			int fd = list.Add(new CoreTextVariable("prop.filename", ResourceHelper.GetString("StringTextVariableFileName")));
			list.Add(new CoreTextVariable("prop.filepath", ResourceHelper.GetString("StringTextVariableFilePath")));
			int fs = list.Add(new CoreTextVariable("prop.filesize", ResourceHelper.GetString("StringTextVariableFileSize")));
			int fc = list.Add(new CoreTextVariable("cou.filemodtime", ResourceHelper.GetString("StringTextVariableCreationTime")));
			list.Add(new CoreTextVariable("col.ptrcount", ResourceHelper.GetString("StringTextVariablePointCount")));
		}
		/// <summary>
		/// event handler for grid settings
		/// </summary>
		/// <param name="sender">the sender</param>
		/// <param name="e">the event args</param>
		/// 
		private static void Grid_AppliedToObject(object sender, CyUpdateDialogEventArgs e)
		{
			// The radial grid is rebuilt on every applied grid change; callers holding the old
			// instance keep a stale grid.
			s_radialGrid = new V2DGridRadial(V2DObjectBehaviorFlags.Snapable);
		}
		/// <summary>
		/// event handler for common settings
		/// </summary>
		/// <param name="sender">the sender</param>
		/// <param name="e">the event args</param>
		/// 
		private static void Common_AppliedToObject(object sender, CyUpdateDialogEventArgs e)
		{
			CommonSettings settings = sender as CommonSettings;
			if(settings != null)
			{
				// Differences are computed before the snapshot is overwritten; after the copy they
				// would always be equal.
				bool needToEditGuide = s_commonSettings.ShowGuides != settings.ShowGuides;
				bool needToEditLineWidth = s_commonSettings.ShowLineWidth != settings.ShowLineWidth;

				s_commonSettings.CopyValuesFrom(settings);

				// Other common setting changes update the snapshot but trigger no redraw.
				if(!needToEditGuide && !needToEditLineWidth)
				{
					return;
				}
				foreach(Document doc in s_docList)
				{
					if(doc != null)
					{
						// the line width affects everything
						if(needToEditLineWidth)
						{
							// A line-width change invalidates every 2D view; the guide pass
							// still runs when guide visibility changed as well.
							foreach(IView iView in doc.Views)
							{
								ViewMap2D viewMap = iView.ViewMap as ViewMap2D;
								if(viewMap != null)
								{
									viewMap.UpdateView(ViewUpdateReason.InvalidateView, iView.ViewMap);
								}
							}
							if(!needToEditGuide) continue;
						}
						// disable view mans and accumulate update events
						bool viewManDisabled = doc.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
						try
						{
							foreach(BFoil foil in doc.DocumentGroup.BaseObjectList)
							{
								if(foil != null)
								{
									foreach(BaseObject baseObject in foil.BaseObjectList)
									{
										if(baseObject != null)
										{
											if(baseObject is BGuide || baseObject is BGuide3D)
											{
												// Removing and reinserting a guide makes the view
												// manager re-evaluate its visibility.
												doc.ViewManRemove(baseObject, false);
												doc.ViewManInsert(baseObject, false);
											}
										}
									}
								}
							}
						}
						finally
						{
							// Re-enabled only if this call disabled them, and in finally so an
							// exception does not leave views frozen.
							if(viewManDisabled)
							{
								doc.EnableAllViewMans(true);
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// event handler for unit settings
		/// </summary>
		/// <param name="sender">the sender</param>
		/// <param name="e">the event args</param>
		/// 
		private static void Unit_AppliedToObject(object sender, CyUpdateDialogEventArgs e)
		{
			// set the new flags
			Unit.Flags = s_settings.Unit.Flags;
			Unit.Precision = s_settings.Unit.Precision;
			UnitSettings settings = sender as UnitSettings;
			if(settings != null)
			{
				// A reference comparison: the clone is a different instance, so this is true for
				// the settings object from ReadGlobalDefaults.
				if(settings != s_unitSettings)
				{
					s_unitSettings.CopyValuesFrom(settings);
					foreach(Document doc in s_docList)
					{
						if(doc != null)
						{
							// disable view mans and accumulate update events
							bool viewManDisabled = doc.DisableAllViewMans(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates);
							try
							{
								foreach(BFoil foil in doc.DocumentGroup.BaseObjectList)
								{
									if(foil != null)
									{
										foreach(BaseObject baseObject in foil.BaseObjectList)
										{
											// dynamic text objects based on units dependency must be recalculated
											BChildText childText = baseObject as BChildText;
											if(childText != null)
											{
												// Child text is removed, rebuilt and reinserted so
												// the view manager indexes its new extent.
												doc.ViewManRemove(childText, false);
												childText.RebuildText();
												doc.ViewManInsert(childText, false);
											}
										}
									}
								}
							}
							finally
							{
								if(viewManDisabled)
								{
									doc.EnableAllViewMans(true);
								}
							}
						}
					}
				}
			}
		}
	}
}
