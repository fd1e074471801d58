/*
 * Holds descriptions of menu entries, tools and tool categories, each identified by a Guid that
 * must not be empty. It also holds a start category whose event handlers can supply a view when a
 * project starts. Most members are plain stored properties. The ones with behavior are the
 * start-category callback, the base-object helpers on ToolsData, and an exception that logs itself
 * when it is constructed.
 */
using System;
using System.Windows.Forms;
using System.Reflection;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Tools;
using Brivelin.PrilaZo;
using Brivelin.DalraVel;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using System.Drawing;

namespace Brivelin.CyCore.PlugIn
{

    /// <summary>
    /// Carries the project-start inputs to the handler and its answer back: the handler stores its
    /// result in returnedData, which OnProjectStart reads afterwards. The fields are public so
    /// handlers can write them directly.
    /// </summary>
    public class ProjectStartCategorieEventArgs
    {
        public object	    sender;
        public object       dataDoc;
        public object       dataFoil;
        public object       returnedData;
        public double       scale;

        /// <summary>
        /// OnProjectStart passes null as sender; returnedData starts out null.
        /// </summary>
        public ProjectStartCategorieEventArgs( object sender, object dataDoc, object dataFoil, double scale )
        {
            this.sender = sender;
            this.dataDoc = dataDoc;
            this.dataFoil = dataFoil;
            this.scale = scale;
        }
    }

    /// <summary>
    /// Describes a start view by name, with a scale (default 50) and a 2D flag (default true); the
    /// view itself comes from the event.
    /// </summary>
    public class ProjectStartCategorie
    {
        /// <summary>
        /// Backing delegate for the event; it is null while no handler is subscribed.
        /// </summary>
        private ProjectStartCategorieEventHandler psceh = null;
        private string		startViewName = string.Empty;
        private bool		is2DView = true;
        private double		startScale = 50;

        /// <summary>
        /// Keeps the default scale of 50 and the 2D flag set to true.
        /// </summary>
        public ProjectStartCategorie( string startViewName )
        {
            this.startViewName = startViewName;
        }

        public ProjectStartCategorie( string startViewName, double startScale, bool is2DView )
        {
            this.startViewName = startViewName;
            this.startScale = startScale;
            this.is2DView = is2DView;
        }

        public double StartScale
        {
            get { return startScale; }
            set { startScale = value; }
        }

        /// <summary>
        /// Handlers are combined into psceh, which OnProjectStart invokes.
        /// </summary>
        public event ProjectStartCategorieEventHandler projectStartCategorieEventHandler
        {
            add { psceh += value; }
            remove { psceh -= value; }
        }

        public string StartViewName
        {
            get { return startViewName; }
        }

        public bool Is2DView
        {
            get { return is2DView; }
            set { is2DView = value; }
        }

        /// <summary>
        /// Builds one args object, calls every subscribed handler in order with it, and returns
        /// returnedData if it is an IView, else null. With several handlers the last value written
        /// wins; with none, no args are built and the result is null.
        /// </summary>
        internal IView OnProjectStart( Document doc, BFoil bFoil, double scale )
        {
            if( psceh != null )
            {
                ProjectStartCategorieEventArgs psce = new ProjectStartCategorieEventArgs( null, doc, bFoil, scale );
                psceh( psce );

                return psce.returnedData as IView;
            }

            return null;
        }
    }

    /// <summary>
    /// Each public constructor records the assembly that called it and always logs the message at
    /// Error level.
    /// </summary>
    public class InvalidHostAppException : BaseException
    {
        /// <summary>
        /// Uses a fixed English message rather than a resource string.
        /// </summary>
        public InvalidHostAppException()
            :this( "HostApplication does not Match the Assembly targetmethod", null, Assembly.GetCallingAssembly(), true )
        {}
	
        public InvalidHostAppException( string message )
            :this( message, null, Assembly.GetCallingAssembly(), true )
        {}
	
        public InvalidHostAppException( string message, Exception inner )
            : this( message, inner, Assembly.GetCallingAssembly(), true )
        {}
	
        /// <summary>
        /// Only this internal form can skip logging, by passing doLog false; every public
        /// constructor passes true.
        /// </summary>
        internal InvalidHostAppException( string message, Exception inner, Assembly thrower, bool doLog )
            : base( message, inner )
        {
            this.Initialize( thrower );

            if( doLog )
                Logging.Log( null, this.Message, LoggingType.Error );
        }
    }

    /// <summary>
    /// Named list type for MenuEntry items, used for sub-menus.
    /// </summary>
    public class MenuEntryList : System.Collections.Generic.List<MenuEntry>
    {
        public MenuEntryList()
        {}
    }

    /// <summary>
    /// One menu item: a Guid fixed at construction, display data, an optional click handler, and
    /// child entries for sub-menus.
    /// </summary>
    public class MenuEntry
    {
        /// <summary>
        /// Explicit values 0, 1 and 2.
        /// </summary>
        public enum EntryType : int
        {
            Entry = 0,
            StateEntry = 1,
            SubMenu = 2
        }

        private readonly System.Guid menuEntryID;
        private EntryType type = EntryType.Entry;
        private bool isChecked;
        private bool firstInGroup;
        private string text = string.Empty;
        private int imageIndex = -1;
        /// <summary>
        /// Each entry starts with its own empty list, so SubMenuEntries is non-null unless it is
        /// set to null.
        /// </summary>
        private MenuEntryList subEntries = new MenuEntryList();
        private MenuEntryClickEventHandler clickHandler;
        private bool documentRelated = true;

        /// <summary>
        /// Throws BaseArgumentException with the E_GUIDEMPTY resource text when given Guid.Empty;
        /// the id cannot change afterwards.
        /// </summary>
        public MenuEntry( System.Guid newMenuEntryID )
        {
            menuEntryID = newMenuEntryID;
            if( menuEntryID == Guid.Empty )
                throw new BaseArgumentException( ResourceHelper.GetString( "E_GUIDEMPTY" ) );
        }

        public System.Guid EntryID
        {
            get { return menuEntryID; }
        }

        public EntryType MenuEntryType
        {
            get { return type; }
            set { type = value; }
        }

        public string Text
        {
            get { return text; }
            set { text = value; }
        }

        public int ImageIndex
        {
            get { return imageIndex; }
            set { imageIndex = value; }
        }

        public MenuEntryList SubMenuEntries
        {
            get { return subEntries; }
            set { subEntries = value; }
        }

        public MenuEntryClickEventHandler ClickHandler
        {
            get { return clickHandler; }
            set { clickHandler = value; }
        }

        /// <summary>
        /// Stored in isChecked; the class only holds the value and never changes it itself.
        /// </summary>
        public bool InitiallyChecked
        {
            get { return isChecked; }
            set { isChecked = value; }
        }

        public bool DocumentRelated
        {
            get { return documentRelated; }
            set { documentRelated = value; }
        }

        public bool FirstInGroup
        {
            get { return firstInGroup; }
            set { firstInGroup = value; }
        }
    }

    /// <summary>
    /// Describes one tool: a Guid fixed at construction, button type and style, text, image index,
    /// optional sub-tools, click handlers, and an optionally attached base object type used by the
    /// right-click and visibility helpers.
    /// </summary>
    public class ToolsData
    {
        /// <summary>
        /// Several names share a value. Tool, Standard and HOW_TO_TOOL all equal PushButton (1),
        /// and TOOLBAR_NAME takes the next value, 2, which is the same as CheckButton, so
        /// comparisons treat the two alike.
        /// </summary>
        public enum TypeOfTool : int
        {
            PopupButton = 0,
            PushButton = 1,
            CheckButton = 2,
            // names of another version 010 uses
            Tool = PushButton,
            Standard = PushButton,
            // names of another version 024 uses
            HOW_TO_TOOL = PushButton,
            TOOLBAR_NAME
        }

        public enum ToolStyle : int
        {
            Image = 0,
            ImageAndText = 1
        }

        private System.Guid toolID;
        /// <summary>
        /// Defaults to PushButton; displayStyle defaults to Image (0).
        /// </summary>
        private TypeOfTool toolType = TypeOfTool.PushButton;
        private ToolStyle displayStyle;
        private string toolName = string.Empty;
        private string toolTipText = string.Empty;
        private int toolImageIndex = -1;
        private bool firstInGroup;
        private ToolsDataList toolsDataList;
        private ToolClickEventHandler tsceh;
        private ToolRightClickEventHandler toolRightClickEventHandler;

        /// <summary>
        /// Set together by AttachToBaseObjectType. A subtype below 0 turns off
        /// DefaultRightClickHandler but not EnsureObjectVisibility.
        /// </summary>
        private System.Type baseObjectType;
        private int baseObjectSubType = -1;
        /// <summary>
        /// Starts as eToolBarSetting.visible.
        /// </summary>
        private eToolBarSetting toolBarSetting = eToolBarSetting.visible;

        /// <summary>
        /// Follows the same empty-Guid rule as MenuEntry.
        /// </summary>
        public ToolsData( System.Guid newToolID )
        {
            toolID = newToolID;
            if( toolID == Guid.Empty )
                throw new BaseArgumentException( ResourceHelper.GetString( "E_GUIDEMPTY" ) );
        }

        public eToolBarSetting ToolBarSetting
        {
            get { return toolBarSetting; }
            set { toolBarSetting = value; }
        }

        public System.Guid ToolID
        {
            get { return toolID; }
        }

        public ToolStyle DisplayStyle
        {
            get { return displayStyle; }
            set { displayStyle = value; }
        }

        public bool FirstInGroup
        {
            get { return firstInGroup; }
            set { firstInGroup = value; }
        }

        public TypeOfTool ToolType
        {
            get { return toolType; }
            set { toolType = value; }
        }

        public string ToolName
        {
            get { return toolName; }
            set { toolName = value; }
        }

        public string ToolTipText
        {
            get { return toolTipText; }
            set { toolTipText = value; }
        }

        public int ToolImageIndex
        {
            get { return toolImageIndex; }
            set { toolImageIndex = value; }
        }

        /// <summary>
        /// Null until set; unlike MenuEntry, no list is created by default.
        /// </summary>
        public ToolsDataList SubOrHowTools
        {
            get { return toolsDataList; }
            set { toolsDataList = value; }
        }

        public ToolClickEventHandler ToolClickHandler
        {
            get { return tsceh; }
            set { tsceh = value; }
        }

        public ToolRightClickEventHandler ToolRightClickHandler
        {
            get { return toolRightClickEventHandler; }
            set { toolRightClickEventHandler = value; }
        }

        /// <summary>
        /// Performs no checks; the two values are read later by DefaultRightClickHandler and
        /// EnsureObjectVisibility.
        /// </summary>
        public void AttachToBaseObjectType( Type baseObjectType, int baseObjectSubType )
        {
            this.baseObjectType = baseObjectType;
            this.baseObjectSubType = baseObjectSubType;
        }

        /// <summary>
        /// Does nothing unless a type and a subtype of 0 or more are attached. Otherwise it asks
        /// Application.BaseProps for the properties list of that pair and shows it as a dialog
        /// owned by Application.MDIWindow, but only if the list exists and has at least one entry;
        /// the dialog result is not used.
        /// </summary>
        public void DefaultRightClickHandler()
        {
            if( baseObjectSubType < 0 || baseObjectType == null )
                return;

            BasePropertiesCollList basePropList = Application.BaseProps.FindBasePropertiesList( baseObjectType, baseObjectSubType );

            if( basePropList != null )
                if( basePropList.Count > 0 )
                {
                    DialogResult result = basePropList.ShowDialog( Application.MDIWindow );
                }
        }

        /// <summary>
        /// Needs only the type, since the subtype is not consulted, and passes the view and type to
        /// Tool.EnsureVisibiliy.
        /// </summary>
        public void EnsureObjectVisibility( IView view )
        {
            if( baseObjectType == null )
                return;

            Tool.EnsureVisibiliy( view, baseObjectType );
        }
    }

    /// <summary>
    /// Groups tools under one category with its own Guid, name, tooltip, image list, click handlers
    /// and a reference to its plug-in.
    /// </summary>
    public class CategoryToolsData
    {
        private IPlugIn			        toolsCategoryAddInReference;
        private System.Guid				categoryID;
        private string			        categoryName = string.Empty;
        private string			        categoryToolTipText = string.Empty;
        private int                     categoryImageIndex = -1;
        private System.Windows.Forms.ImageList	categoryAndToolsImageList;
        private ToolsDataList			categoryTools;
        private ToolClickEventHandler	toolsCategoryClickHandler;
        private ToolRightClickEventHandler	categoryToolRightClickEventHandler;
        /// <summary>
        /// Starts true, as in MenuEntry.
        /// </summary>
        private bool					documentRelated = true;

        /// <summary>
        /// Unlike MenuEntry and ToolsData, an empty Guid here raises System.ArgumentException,
        /// though with the same E_GUIDEMPTY resource text.
        /// </summary>
        public CategoryToolsData( System.Guid categoryID )
        {
            this.categoryID = categoryID;

            if( this.categoryID == System.Guid.Empty )
                throw new System.ArgumentException( ResourceHelper.GetString( "E_GUIDEMPTY" ) );
        }

        public IPlugIn CategoryPlugIn
        {
            get { return toolsCategoryAddInReference; }
            set { toolsCategoryAddInReference = value; }
        }

        public System.Guid CategoryID
        {
            get { return categoryID; }
        }

        public string CategoryName
        {
            get { return categoryName; }
            set { categoryName = value; }
        }

        public string CategoryToolTipText
        {
            get { return categoryToolTipText; }
            set { categoryToolTipText = value; }
        }

        public int CategoryImageIndex
        {
            get { return categoryImageIndex; }
            set { categoryImageIndex = value; }
        }

        /// <summary>
        /// Stored as given; the class does not check any image index against it.
        /// </summary>
        public System.Windows.Forms.ImageList CategoryAndToolsImageList
        {
            get { return categoryAndToolsImageList; }
            set { categoryAndToolsImageList = value; }
        }

        /// <summary>
        /// Null until set; no list is created by default.
        /// </summary>
        public ToolsDataList CategoryTools
        {
            get { return categoryTools; }
            set { categoryTools = value; }
        }

        public ToolClickEventHandler CategoryToolClickHandler
        {
            get { return toolsCategoryClickHandler; }
            set { toolsCategoryClickHandler = value; }
        }

        public ToolRightClickEventHandler CategoryToolRightClickHandler
        {
            get { return categoryToolRightClickEventHandler; }
            set { categoryToolRightClickEventHandler = value; }
        }

        public bool DocumentRelated
        {
            get { return documentRelated; }
            set { documentRelated = value; }
        }
    }
}
