using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Licensing;
using Brivelin.CyGUI;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;
using System.ComponentModel;

namespace Brivelin.CyCore.PlugIn
{
	/// <summary>
	/// A class to serve as the total host for plug-ins.
	/// </summary>
	public class DalraVelHost : IPlugInHost
	{
		#region Declarations

		/// <summary>
		/// A collection for the loaded and tested plug-ins after loading.
		/// </summary>
		private static readonly PlugInDataList m_PlugIns = new PlugInDataList();
		/// <summary>
		/// The name of the application configuration section that lists plug-ins (no configuration
		/// file of the project names one; stand-in: the member's name as text).
		/// </summary>
		public const string PlugInConfigSection = "PlugInConfigSection";
		/// <summary>
		/// A collection for the loaded and tested plug-ins after loading.
		/// </summary>
		public static PlugInDataList PlugIns
		{
			get { return m_PlugIns; }
		}

		/// <summary>
		/// A stack to save any occuring exceptions during a load run.
		/// </summary>
		private static readonly ExceptionStack m_LoadExceptionStack = new ExceptionStack();
		/// <summary>
		/// A stack to save any occuring exceptions during a load run.
		/// </summary>
		public static ExceptionStack LoadExceptionStack
		{
			get { return m_LoadExceptionStack; }
		}

		#endregion

		#region Implements IPlugInHost

		/// <summary>
		/// Collects any distributed plug-in.
		/// </summary>
		public void CollectPlugIns()
		{
			// The list file name comes from resources and is resolved inside the plug-in folder,
			// which the folder scan below also searches.
			string providerPath = ResourceHelper.GetString( "PlugInLoadList" );
			// Cleared first so that calling this again replaces the previous run's entries instead
			// of appending to them.
			PlugIns.Clear();
			// List-file plug-ins are added before scanned ones, so they come first in PlugIns:
			// they are initialized and finalized first, and GetPluginDataString matches them
			// first.
			IPlugInProvider provider =
				new XmlFilePlugInProvider( Path.Combine( GlobalConfig.AppPlugInPath , providerPath ) );
			provider.LoadPlugIns();
			PlugIns.AddRange( provider.LoadedPlugIns );
			provider = new DynamicFindPlugInProvider( GlobalConfig.AppPlugInPath );
			provider.LoadPlugIns();
			PlugIns.AddRange( provider.LoadedPlugIns );
		}

		/// <summary>
		/// Invoked prior to registration and model initialization during the application's startup phase.
		/// </summary>
		public void InitializePlugIns()
		{
			// Set before the plug-in loop, so it takes effect even when no plug-ins are loaded.
			Application.BaseProps.IsUnique = true;
			if ( PlugIns == null )
				return;
			foreach ( PlugInData plugInData in PlugIns )
			{
				IPlugIn plugIn = plugInData.PlugIn;
				// An entry without an instance is skipped, not reported.
				if ( plugIn == null )
					continue;
				// Each plug-in has its own try block, so one failing Initialize does not stop the
				// remaining plug-ins from starting.
				try
				{
					plugIn.Initialize( this );
				}
				catch ( LicenseExpiredException exc )
				{
					// An expired license is logged only when logging is enabled; any other
					// exception is always logged, together with the plug-in's string form.
					if ( GlobalConfig.LoggingLevel != LoggingLevelType.Release )
					{
						Logging.Log( this , "InitializePlugIns()" , exc.Message , LoggingType.Error );
					}
				}
				catch ( Exception exc )
				{
					Logging.Log( this , "InitializePlugIns()" ,
					             string.Format( "{0}{1}{2}" , exc.Message , Environment.NewLine , plugIn ) ,
					             LoggingType.Error );
				}
			}
		}

		/// <summary>
		/// Invoked prior to the application's close event.
		/// </summary>
		public void FinalizePlugIns()
		{
			if ( PlugIns == null )
				return;
			foreach ( PlugInData plugInData in PlugIns )
			{
				IPlugIn plugIn = plugInData.PlugIn;
				if ( plugIn == null )
					continue;
				// Each Dispose is guarded separately, so every plug-in gets its shutdown call even
				// if an earlier one throws.
				try
				{
					plugIn.Dispose();
				}
				#region HideVSException
				catch ( FileLoadException exc )
				{
					// A FileLoadException from Dispose is logged only when logging is enabled;
					// other exceptions are always logged.
					if ( GlobalConfig.LoggingLevel != LoggingLevelType.Release )
					{
						Logging.Log( this , "FinalizePlugIns()" , exc.Message , LoggingType.Error );
					}
				}
				#endregion

				catch ( Exception exc )
				{
					Logging.Log( this , "FinalizePlugIns()" ,
					             string.Format( "{0}{1}{2}" , exc.Message , Environment.NewLine , plugIn ) ,
					             LoggingType.Error );
				}
			}
		}

		/// <summary>
		/// Returns the saved data string of the requested plug-in
		/// </summary>
		/// <param name="currPlugin">Required. The requested plug-in.</param>
		/// <returns>The specified plug-in's data string</returns>
		public string GetPluginDataString( IPlugIn currPlugin )
		{
			try
			{
				// Returns null for a null plug-in, for no match, and for any exception; callers
				// cannot tell these cases apart.
				if ( currPlugin == null )
				{
					return null;
				}
				if ( PlugIns != null )
				{
					foreach ( PlugInData plugInData in PlugIns )
					{
						string assemblyFullName = currPlugin.GetType().Assembly.FullName;
						// Entries are matched by assembly full name, so several plug-in types from
						// one assembly all get the data string of the first matching entry.
						if ( plugInData.AssemblyFullName == assemblyFullName )
						{
							return plugInData.DataString;
						}
					}
				}
				return null;
			}
			catch ( Exception exc )
			{
				// Only the stack trace is logged and null is returned; the exception is not passed
				// to the caller.
				Logging.Log( this , exc.StackTrace , LoggingType.Error );
				return null;
			}
		}

		/// <summary>
		/// Reports any exceptions occurring during the load run of the plug-ins.
		/// </summary>
		public void ReportPlugInsLoadErrors()
		{
			// The dialog appears whenever the stack holds any exception, but only
			// PlugInLoadException adds a name to the text.
			if (LoadExceptionStack.Exceptions.Count > 0)
			{
				string mbCaption = ResourceHelper.GetString("MbCap_PlugInLoadError");
				string mbText = ResourceHelper.GetString("MsgBox_LoadError");
				foreach(Exception exc in LoadExceptionStack.Exceptions)
				{
					PlugInLoadException plugInExc = exc as PlugInLoadException;
					if (plugInExc != null && plugInExc.PlugInName != null)
					{
						// Every name is followed by ", ", the last one included: names "A" and "B"
						// give the resource text followed by "A, B, ".
						mbText += plugInExc.PlugInName + ", ";
					}
				}
				DialogResult result = MessageBox.Show(mbText,
					mbCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		/// <summary>
		/// Occurs after the application is flagged to close, which can be used to cancel the shutdown.
		/// </summary>
		public event ApplicationClosingEventHandler ApplicationClosing;
		/// <summary>
		/// Performs the actual event raise.
		/// </summary>
		internal void OnApplicationClosing( CancelEventArgs e )
		{
			// With no subscribers nothing is raised. Handlers receive the same args, so a handler
			// that sets Cancel can stop the shutdown.
			if ( ApplicationClosing != null )
			{
				ApplicationClosing( e );
			}
		}


		/// <summary>
		/// Occurs if the parent application calls a tool.
		/// </summary>
		public event MDIParentToolEventHandler MDIParentTool;
		/// <summary>
		/// Performs the actual event raise.
		/// </summary>
		internal void OnMDIParentTool( MDIParentToolEventHandlerArgs e )
		{
			if ( MDIParentTool != null )
			{
				MDIParentTool( e );
			}
		}

		/// <summary>
		/// Adds a tool category with tools to the MDI parent application.
		/// </summary>
		/// <param name="categoryToolData">The category's tool data.</param>
		public void CategoryAddTools( object categoryToolData )
		{
			CategoryToolsData pToolData = categoryToolData as CategoryToolsData;
			// The as-cast also yields null for a null argument, so null is reported as an invalid
			// cast.
			if ( pToolData == null )
			{
				throw new BaseArgumentException( ResourceHelper.GetString( "Exception_InvalidCast" ) );
			}
			Application.MDIParent.CategoryAddTools( pToolData );
		}

		/// <summary>
		/// Adds a single tool to the specific category on the MDI parent.
		/// </summary>
		/// <param name="categoryID">The valid category's Global ID.</param>
		/// <param name="parentToolID">The tool's parent ToolData.</param>
		/// <param name="toolImages">Image collection.</param>
		/// <param name="toolData">The tools's ToolData class type.</param>
		public void CategoryAddTool( Guid categoryID , Guid parentToolID , object toolImages , object toolData )
		{
			ImageList images = toolImages as ImageList;
			ToolsData pToolData = toolData as ToolsData;
			// A null argument fails the as-cast too and is reported as the wrong type, not as
			// null.
			if ( images == null )
			{
				throw new BaseArgumentException( "CategoryAddTool" , "Parameter" + " toolImages " + "is no ImageList" );
			}
			if ( pToolData == null )
			{
				throw new BaseArgumentException( "CategoryAddTool" , "Parameter" + " toolData " + "is no ToolsData" );
			}
			Application.MDIParent.CategoryAddTool( categoryID , parentToolID , images , pToolData );
		}

		/// <summary>
		/// Adds a plug-in menu entry.
		/// </summary>
		/// <param name="plugInMenuEntry">Must be of type PlugInMenuEntry.</param>
		public void MenuAddEntry( object plugInMenuEntry )
		{
			PlugInMenuEntry pPlugInMenuEntry = plugInMenuEntry as PlugInMenuEntry;
			// The is-check also rejects null, so a null entry throws the invalid-cast error.
			if ( !( plugInMenuEntry is PlugInMenuEntry ) )
			{
				throw new BaseArgumentException( ResourceHelper.GetString( "Exception_InvalidCast" ) );
			}
			Application.AddPlugInMenuEntry( pPlugInMenuEntry );
		}

		/// <summary>
		/// Adds a tool to the modification toolbar.
		/// </summary>
		/// <param name="categoryName">The new tool-category.</param>
		/// <param name="categoryImageIndex">The category's image index</param>
		/// <param name="categoryImages">Assign the category's item images.</param>
		/// <param name="tool">The tools.:An IEnumerable enlisting the tools.</param>
		public void ModificationToolbarAddTool( string categoryName , int categoryImageIndex , object categoryImages , object tool )
		{
			// Null arguments raise the null-argument exception before the type checks raise
			// invalid-cast. The category name and image index are passed on unchecked.
			if ( categoryImages == null )
			{
				throw new BaseArgumentNullException( "categoryImages" );
			}
			if ( tool == null )
			{
				throw new BaseArgumentNullException( "tool" );
			}
			ImageList pCategoryImages = categoryImages as ImageList;
			ToolsData pTool = tool as ToolsData;
			if ( pCategoryImages == null )
			{
				throw new BaseInvalidCastException( "'categoryImages' is no 'ImageList'" );
			}
			if ( pTool == null )
			{
				throw new BaseInvalidCastException( "'tool' is no 'ToolsData'" );
			}
			Application.ModificationToolbarAddTool( categoryName , categoryImageIndex , pCategoryImages , pTool );
		}

		/// <summary>
		/// Registers a BaseProperties object for use in the parent application.
		/// </summary>
		/// <param name="baseProperties">Must be of type BaseProperties.</param>
		public void RegisterBasePropertiesObject( object baseProperties )
		{
			BaseProperties props = baseProperties as BaseProperties;
			// The is-check also rejects null.
			if ( !( baseProperties is BaseProperties ) )
			{
				throw new BaseArgumentException( ResourceHelper.GetString( "Exception_InvalidCast" ) );
			}
			Application.RegisterBasePropertiesObject( props );
		}

		/// <summary>
		/// Registers an configuration category that allows plug-ins to store their configuration data.
		/// Searching the Categories API's Section data field with this unique name allows to restore the
		/// configuration data.
		/// </summary>
		/// <param name="plugIn">The registering plug-in.</param>
		/// <returns>A generic object of the for configuration data storage class Configuration (Added
		/// first as key-value entry)</returns>
		public object RegisterConfigCategory( IPlugIn plugIn )
		{
			if ( plugIn == null )
			{
				throw new BaseArgumentNullException( "plugIn" );
			}
			string plugInCategoryName = GlobalConfig.GetCategoryName( CyConfigCategoryType.PlugIn , plugIn );
			return GlobalConfig.Categories[plugInCategoryName , true];
		}

		/// <summary>
		/// Registers a base object type and its display name so properties dialogs can be shown.
		/// </summary>
		/// <param name="category">Enter the category name in which to add the new object type.</param>
		/// <param name="baseObjectType">The base object's type.</param>
		/// <param name="baseObjectName">The base object's name.</param>
		public void RegisterBaseObjectType( string category , Type baseObjectType , string baseObjectName )
		{
			Application.RegisterBaseObjectType( category , baseObjectType , baseObjectName );
		}

		/// <summary>
		/// Adds a plug-in menu to the menubar.
		/// </summary>
		/// <param name="menuID">Must be a valid menu Guid.</param>
		/// <param name="menuText">Must be valid menu text.</param>
		/// <param name="menuImage">Must be a valid system image.</param>
		public void PlugInMenubarAddMenu( Guid menuID , string menuText , object menuImage )
		{
			if ( menuID == Guid.Empty )
			{
				throw new BaseArgumentException( "menuID" , "Must be non-empty Guid." );
			}
			if ( string.IsNullOrEmpty( menuText ) )
			{
				throw new BaseArgumentException( "menuText" , "Must be non-empty string." );
			}
			// An image of any other type, or null, is passed on as null instead of causing an
			// error.
			Application.PlugInMenubarAddMenu( menuID , menuText , menuImage as System.Drawing.Image );
		}

		/// <summary>
		/// Removes a plug-in menu from the menubar.
		/// </summary>
		/// <param name="menuID">Must be a valid menu Guid.</param>
		public void PlugInMenubarRemoveMenu( Guid menuID )
		{
			if ( menuID == Guid.Empty )
			{
				throw new BaseArgumentException( "menuID" , "Must be non-empty Guid." );
			}
			Application.PlugInMenubarRemoveMenu( menuID );
		}

		/// <summary>
		/// Adds plug-in menu entries to the specific menu on the menubar.
		/// </summary>
		/// <param name="menuID">Must be a valid menu Guid.</param>
		/// <param name="entryImages">Must be 16x16 system images.</param>
		/// <param name="menuEntryList">Can be within a key-value pair, or generic.</param>
		public void PlugInMenubarAddMenuEntries( Guid menuID , object entryImages , object menuEntryList )
		{
			if ( menuID == Guid.Empty )
			{
				throw new BaseArgumentException( "menuID" , "Must be non-empty Guid." );
			}
			// Images are checked before the entry list, so if both are wrong only the image error
			// is reported.
			ImageList images = entryImages as ImageList;
			if ( images == null )
			{
				throw new BaseArgumentException( "PlugInMenubarAddMenuEntries" , "Parameter" + " entryImages " + "is no ImageList." );
			}
			MenuEntryList entryList = menuEntryList as MenuEntryList;
			if ( entryList == null )
			{
				throw new BaseArgumentException( "PlugInMenubarAddMenuEntries" , "Parameter" + " menuEntryList " + "is no List<MenuEntry>." );
			}

			Application.PlugInMenubarAddMenuEntries( menuID , images , entryList );
		}

		/// <summary>
		/// Removes a plug-in menu entry from the specific menu on the menubar.
		/// </summary>
		/// <param name="menuID">Must be a valid menu Guid.</param>
		/// <param name="menuEntryID">Must be a valid entry Guid.</param>
		public void PlugInMenubarRemoveEntry( Guid menuID , Guid menuEntryID )
		{
			if ( menuID == Guid.Empty )
			{
				throw new BaseArgumentException( "menuID" , "Must be non-empty Guid." );
			}
			if ( menuEntryID == Guid.Empty )
			{
				throw new BaseArgumentException( "menuEntryID" , "Must be non-empty Guid." );
			}
			Application.PlugInMenubarRemoveEntry( menuID , menuEntryID );
		}

		/// <summary>
		/// Enables/Disables a plug-in menu entry from the specific menu on the menubar.
		/// </summary>
		/// <param name="menuID">Must be a valid menu Guid.</param>
		/// <param name="menuEntryID">Must be a valid entry Guid.</param>
		/// <param name="enable">The entry's enabling status.</param>
		public void PlugInMenubarEnableEntry( Guid menuID , Guid menuEntryID , bool enable )
		{
			if ( menuID == Guid.Empty )
			{
				throw new BaseArgumentException( "menuID" , "Must be non-empty Guid." );
			}
			if ( menuEntryID == Guid.Empty )
			{
				throw new BaseArgumentException( "menuEntryID" , "Must be non-empty Guid." );
			}
			Application.PlugInMenubarEnableEntry( menuID , menuEntryID , enable );
		}

		/// <summary>
		/// Retrieves the specified help file in the plugins\culture or plugins path.
		/// Returns null if help file cannot be found.
		/// </summary>
		/// <param name="fileName">Enter the help file's name.</param>
		/// <returns>Returns the help file path or null.</returns>
		public string GetHelpFilePath(string fileName)
		{
			if ( string.IsNullOrEmpty( fileName ) )
			{
				throw new BaseArgumentException( "fileName" , "Must be non-empty." );
			}
			// The culture-specific folder is tried first, so a file present in both folders
			// resolves to the culture copy. If fileName is an absolute path, Path.Combine returns
			// it unchanged and both lookups test that same path.
			string helpFilePath = Path.Combine( GlobalConfig.AppPlugInCulturePath , fileName );
			if ( !File.Exists( helpFilePath ) )
			{
				helpFilePath = Path.Combine( GlobalConfig.AppPlugInPath , fileName );
			}
			// Null if the file is in neither folder.
			if ( !File.Exists( helpFilePath ) )
			{
				return null;
			}
			return helpFilePath;
		}

		/// <summary>
		/// Adds the specific category, and related images, to a tool section.
		/// </summary>
		public void AddProjectStartCategorie( object projectStartCat )
		{
			try
			{
				// A value of another type is passed on as null. Exceptions are logged and not
				// rethrown, so the caller gets no sign of failure.
				DocumentManager.projCreationCategories.Add( projectStartCat as ProjectStartCategorie );
			}
			catch ( Exception exc )
			{
				Logging.Log( this , exc.StackTrace , LoggingType.Error );
			}
		}

		#endregion

	}
}
