using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Brivelin.CyCore;
using Brivelin.CyCore.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyDocMan;
using Brivelin.CyDocMan.Forms;
using Brivelin.PrilaZo.IO;
using Brivelin.CyCore.Export;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCatalog;
using Brivelin.DalraVel;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyGUI;
using Brivelin.CyCore.Views;
using Brivelin.CyAEC;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex;
using Brivelin.CyCore.PlugIn;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.CyApp
{
	/// <summary>
	/// Summary description for MDIParent.
	/// </summary>
	public partial class MDIParent : Form, IMDIParent
	{
#region Properties


		/// <summary>
		/// Determines, if the MDIParent shall close right away,
		/// because the DocumentManager is shutting down the application.
		/// </summary>
		/// <value>
		/// true, if the MDIParent shall close.
		/// </value>
		internal bool ShuttingDown
		{
			get;
		}

#endregion

#region Methods

		/// <summary>
		/// Removes a Tool from a Toolbar.
		/// </summary>
		/// <param name="toolBar">the identifier of the toolbar</param>
		/// <param name="toolGuid">the Guid fo the tool to modify</param>
		/// <exception cref="BaseArgumentException">if <paramref name="toolGuid"/> is <see cref="System.Guid.Empty" />.</exception>
		public void ToolbarRemoveTool(ApplicationToolbars toolBar, Guid toolGuid)
		{
			// Guid.Empty is rejected with an exception, but every other failure in this method
			// (unknown toolbar, missing tool, errors while removing) is logged or ignored and the
			// method just returns.
			if (toolGuid == Guid.Empty)
			{
				throw new BaseArgumentException(Str.Res(8166));
			}

			bool beganUpdate = !this.MainToolbarsManager.IsUpdating;
			try
			{
				// BeginUpdate is only called when no update is already running, and the finally
				// block ends only the update begun here, so a caller's batch update stays open.
				if (beganUpdate)
				{
					this.MainToolbarsManager.BeginUpdate();
				}
				
				string key = toolGuid.ToString();
				UltraToolbar actToolbar = null;
				// Only the Main, GraphicToolList and Draw3DList values map to a toolbar. Any other
				// ApplicationToolbars value leaves actToolbar null, and the method returns without
				// doing anything.
				switch( toolBar )
				{
					case ApplicationToolbars.Standard: actToolbar = this.MainToolbarsManager.Toolbars[Str.Res(8094)]; break; //Main Toolbar
					case ApplicationToolbars.GraphicToolList: actToolbar = this.MainToolbarsManager.Toolbars[Str.Res(8111)]; break; //Graphic Toolbar
					case ApplicationToolbars.View3D: actToolbar = this.MainToolbarsManager.Toolbars[Str.Res(8124)]; break; //3D Toolbar
				}
				if( actToolbar == null || string.IsNullOrEmpty(key) )
				{
					return;
				}

				// Tools are looked up by the string form of their Guid, the same key format
				// PlugInMenubarAddMenu uses when it creates menu tools.
				ToolBase tool = actToolbar.Tools[key];
				if( tool != null )
				{
					// The tool is removed from the toolbar's instance list first and then from the
					// manager's shared Tools collection. Removing it only from the toolbar would
					// leave the shared tool definition registered.
					actToolbar.Tools.Remove(tool);
					this.MainToolbarsManager.Tools.Remove(tool);
					
					// The matching _toolsEntriesByToolID entry must have both a key equal to the tool key and a value
					// whose ToolID has that same string form. An entry that matches only by key
					// stays in the collection.
					foreach (KeyValuePair<string, Brivelin.CyCore.PlugIn.ToolsData> helpToolsData in this._toolsEntriesByToolID)
					{
						if (helpToolsData.Key == null || helpToolsData.Key != tool.Key)
						{
							continue;
						}
						
						Brivelin.CyCore.PlugIn.ToolsData tempToolsData = helpToolsData.Value;
						if ( tempToolsData == null )
						{
							continue;
						}
						if ( tempToolsData.ToolID.ToString() != tool.Key )
						{
							continue;
						}

						// The loop breaks right after the removal, so the enumerator is not
						// advanced after _toolsEntriesByToolID has changed and the collection-modified exception is
						// avoided. At most one entry is removed.
						this._toolsEntriesByToolID.Remove(helpToolsData);
						break;
					}
				}
			}
			catch(Exception ex)
			{
				// trace and continue
				Logging.Log(this, Str.Res(8213), ex, LoggingType.Error);
				return;
			}
			finally
			{
				// This runs on every exit path, including the early return for an unknown toolbar
				// and the return in the catch block, so the toolbars manager is never left in the
				// updating state by this method.
				if (beganUpdate)
				{
					this.MainToolbarsManager.EndUpdate();
				}
			}
		}

		/// <summary>
		/// Enables or disables a Tool in a Toolbar.
		/// </summary>
		/// <param name="toolBar">the name of the toolbar</param>
		/// <param name="toolGuid">the Guid for the tool to modify</param>
		/// <param name="enable">toggle Enabled property</param>
		/// <exception cref="BaseArgumentException">if <paramref name="toolGuid"/> is <see cref="System.Guid.Empty" />.</exception>
		public void ToolbarEnableTool(ApplicationToolbars toolBar, Guid toolGuid, bool enable)
		{
			if (toolGuid == Guid.Empty)
			{
				throw new BaseArgumentException(Str.Res(8166));
			}

			bool beganUpdate = !this.MainToolbarsManager.IsUpdating;
			try
			{
				if (beganUpdate)
				{
					this.MainToolbarsManager.BeginUpdate();
				}
				
				UltraToolbar actToolbar = null;
				// This is the same toolbar mapping as in ToolbarRemoveTool. An unmapped enum value
				// is silently ignored.
				switch( toolBar )
				{
					case ApplicationToolbars.Standard: actToolbar = this.MainToolbarsManager.Toolbars[Str.Res(8094)]; break; //Main Toolbar
					case ApplicationToolbars.GraphicToolList: actToolbar = this.MainToolbarsManager.Toolbars[Str.Res(8111)]; break; //Graphic Toolbar
					case ApplicationToolbars.View3D: actToolbar = this.MainToolbarsManager.Toolbars[Str.Res(8124)]; break; //3D Toolbar
				}
				if( actToolbar == null )
				{
					return;
				}
				
				string key = toolGuid.ToString();
				if( string.IsNullOrEmpty(key) )
				{
					return;
				}
								
				ToolBase tool = actToolbar.Tools[key];
				if( tool != null )
				{
					// SharedProps is shared by every instance of the tool, so this enables or
					// disables the tool on all toolbars and menus that show it, not only on the
					// named toolbar.
					tool.SharedProps.Enabled = enable;
				}
				
			}
			catch(Exception ex)
			{
				// trace and continue
				Logging.Log(this, Str.Res(8248), ex, LoggingType.Error);
				return;
			}
			finally
			{
				if (beganUpdate)
				{
					this.MainToolbarsManager.EndUpdate();
				}
			}
		}
		
		/// <summary>
		/// Adds a Menu to the main menubar for plug-ins. 
		/// </summary>
		/// <remarks>
		/// The add-in has to generate a custom menu or submenu on the main menubar.
		/// </remarks>
		/// <param name="menuID">the identifier of the menu</param>
		/// <param name="menuText">the Text of the menu</param>
		/// <param name="menuImage">Image of the menu</param>
		/// <exception cref="BaseArgumentException">if <paramref name="menuID"/> is <see cref="System.Guid.Empty" /> or <paramref name="menuText"/> is <code>null</code> or <see cref="System.String.Empty" />.</exception>
		public void PlugInMenubarAddMenu( Guid menuID, string menuText, Image menuImage )
		{
			if (menuID == Guid.Empty)
			{
				throw new BaseArgumentException(Str.Res(8283), Str.Res(8342));
			}
			if (string.IsNullOrEmpty(menuText))
			{
				throw new BaseArgumentException(Str.Res(8355), Str.Res(8396));
			}
			
			// Adding is idempotent. A second call with a menuID that is already known returns
			// without changing the existing caption or image.
			foreach( MenuBarData item in mPlugInMenuBars )
			{
				if( item.MenuGuid == menuID )
				{
					return; // get out of here, Menu is already there
				}
			}
			
			// The menu tool's key is menuID.ToString(). PlugInMenubarRemoveMenu,
			// PlugInMenubarRemoveEntry and PlugInMenubarEnableEntry find menus by comparing
			// against this key.
			ToolBase tool = new PopupMenuTool(menuID.ToString());
			((PopupMenuTool)tool).DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Standard;
			Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
			tool.SharedProps.AppearancesSmall.Appearance = appearance;
			tool.SharedProps.Caption = menuText;
			tool.SharedProps.CustomizerCaption = menuText;
			// Without an image the display style is forced to text only, so the menu keeps a
			// visible caption even though its Appearance carries no image.
			if( menuImage != null )
			{
				appearance.Image = menuImage;
				tool.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			} 
			else
			{
				tool.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			}

			// The tool must be registered in the manager's Tools collection before
			// mPlugInMenusToolbar.Tools.AddTool can add an instance by key.
			int index = this.MainToolbarsManager.Tools.Add(tool);
			this.mPlugInMenusToolbar.Tools.AddTool(tool.Key);

			MenuBarData menuContainer = new MenuBarData(menuID, menuText, tool);
			// mPlugInMenuBars is the list of plug-in menus. Every other plug-in menu method searches it, so a
			// menu created without this entry could never be found again.
			mPlugInMenuBars.Add(menuContainer);
		}

		/// <summary>
		/// Removes a Menu from the main menubar for plug-ins. 
		/// </summary>
		/// <param name="menuID">the identifier of the menu</param>
		/// <exception cref="BaseArgumentException">if <paramref name="menuID"/> is <see cref="System.Guid.Empty" /> .</exception>
		public void PlugInMenubarRemoveMenu( Guid menuID )
		{
			if (menuID == Guid.Empty)
			{
				throw new BaseArgumentException(Str.Res(8283), Str.Res(8342));
			}

			string key = menuID.ToString();
			// mPlugInMenuBars.Remove is called while mPlugInMenuBars is being enumerated. This only works because the method
			// returns immediately afterwards, so the loop never continues over the changed list.
			foreach( MenuBarData item in mPlugInMenuBars )
			{
				if( key == item.MenuTool.Key )
				{
					// The menu instance is removed from mPlugInMenusToolbar before the shared tool definition is
					// removed from the manager, which is the reverse of the order used when
					// adding.
					this.mPlugInMenusToolbar.Tools.Remove(item.MenuTool);
					this.MainToolbarsManager.Tools.Remove(item.MenuTool);

					mPlugInMenuBars.Remove(item);
					return;
				}
			}
		}
		
		
		/// <summary>
		/// Adds entries to a previously generated main menubar menu. 
		/// </summary>
		/// <remarks>
		/// The add-in has to provide a submenu entry list for each submenu to generate.
		/// </remarks>
		/// <param name="menuID">the identifier of the menu to connect the entries with</param>
		/// <param name="entryImages">the Image list used by the menu</param>
		/// <param name="menuEntryList">Collection if menu entrys to add</param>
		/// <exception cref="BaseArgumentException">if <paramref name="menuID"/> is <see cref="System.Guid.Empty" />.</exception>
		/// <exception cref="BaseArgumentNullException">if <paramref name="entryImages"/> is <code>null</code>.</exception>
		/// <exception cref="BaseArgumentNullException">if <paramref name="menuEntryList"/> is <code>null</code>.</exception>
		public void PlugInMenubarAddMenuEntries( Guid menuID, ImageList entryImages, MenuEntryList menuEntryList)
		{
			if (menuID == Guid.Empty)
			{
				throw new BaseArgumentException(Str.Res(8283), Str.Res(8342));
			}
			if (entryImages == null)
			{
				throw new BaseArgumentNullException(Str.Res(8413));
			}
			if (menuEntryList == null)
			{
				throw new BaseArgumentNullException(Str.Res(8436));
			}
						
			// search for the menu entry, fail silently if not found
			MenuBarData menuContainer = null;
			foreach( MenuBarData item in mPlugInMenuBars )
			{
				if( menuID == item.MenuGuid )
				{
					menuContainer = item;
					break;
				}
			}
			// An unknown menuID, or a container whose tool is not a PopupMenuTool, adds nothing
			// and raises no error.
			if( menuContainer != null )
			{
				var popup = menuContainer.MenuTool as PopupMenuTool;
				if ( popup == null )
				{
					return;
				}
				
				foreach( Brivelin.CyCore.PlugIn.MenuEntry menuEntry in menuEntryList )
				{
					// A null result from ToolbarCreateNormalMenutool skips that entry, and the
					// remaining entries are still added.
					ToolBase entry = this._GetNewTool( menuEntry, entryImages, menuContainer.ToolList );
					if (entry != null)
					{
						popup.Tools.AddTool(entry.Key);
						
						// IsFirstInGroup is a per-instance property, so it is set on the instance
						// inside this popup and not on SharedProps. A group separator is drawn
						// only in this menu.
						Infragistics.Win.UltraWinToolbars.ToolBase toolbase = popup.Tools[entry.Key];
						if ((toolbase != null) && (toolbase.InstanceProps != null))
						{
							toolbase.InstanceProps.IsFirstInGroup = menuEntry.FirstInGroup;
						}
					}
				}
			}
		}

		/// <summary>
		/// Removes an entry from a previously generated main menubar menu. 
		/// </summary>
		/// <remarks>
		/// The add-in has to provide a submenu entry list for each submenu to generate.
		/// </remarks>
		/// <param name="menuID">the identifier of the menu</param>
		/// <param name="menuEntryID">the identifier of the menu entry to remove</param>
		/// <exception cref="BaseArgumentException">if <paramref name="menuID"/> is <see cref="System.Guid.Empty" /> or <paramref name="menuEntryID"/> is <see cref="System.Guid.Empty" />.</exception>
		public void PlugInMenubarRemoveEntry( Guid menuID, Guid menuEntryID)
		{
			if (menuID == Guid.Empty)
			{
				throw new BaseArgumentException(Str.Res(8283), Str.Res(8342));
			}
			if (menuEntryID == Guid.Empty)
			{
				throw new BaseArgumentException(Str.Res(8283), Str.Res(8463));
			}
							
			// search for the menu entry, fail silently if not found
			string key = menuID.ToString();
			foreach( MenuBarData item in mPlugInMenuBars )
			{
				if( key == item.MenuTool.Key )
				{
					string entryKey = menuEntryID.ToString();
					// Entries are matched by the string form of menuEntryID against the tool keys
					// held in the menu's ToolList.
					foreach( KeyValuePair<Infragistics.Win.UltraWinToolbars.ToolBase, Brivelin.CyCore.PlugIn.MenuEntry> deepItem in item.ToolList )
					{					
						ToolBase helpTool = deepItem.Key;
						if( helpTool.Key == entryKey )
						{
							// The entry is detached from its owning popup, if it has one, before
							// its shared definition is removed from the manager.
							PopupMenuTool parentTool = helpTool.Owner as PopupMenuTool;
							if (parentTool != null)
							{
								parentTool.Tools.Remove(helpTool);
							}

							this.MainToolbarsManager.Tools.Remove(helpTool);
							// ToolList is changed during enumeration. This is safe only because of
							// the return that follows.
							bool retRemove = item.ToolList.Remove(deepItem);

							return;
						}
					}
				}
			}
		}
		
		
		/// <summary>
		/// Enables or disables a Menu Entry in the main menubar for plug-ins. 
		/// </summary>
		/// <param name="menuID">the identifier of the menu</param>
		/// <param name="menuEntryID">the identifier of the menu</param>
		/// <param name="enable">Toggle Enabled</param>
		/// <exception cref="BaseArgumentException">if <paramref name="menuID"/> is <see cref="System.Guid.Empty" /> or <paramref name="menuEntryID"/> is <see cref="System.Guid.Empty" />.</exception>
		public void PlugInMenubarEnableEntry( Guid menuID, Guid menuEntryID, bool enable )
		{
			if (menuID == Guid.Empty)
			{
				throw new BaseArgumentException(Str.Res(8283), Str.Res(8342));
			}
			if (menuEntryID == Guid.Empty)
			{
				throw new BaseArgumentException(Str.Res(8283), Str.Res(8463));
			}
							
			// search for the menu entry, fail silently if not found
			string key = menuID.ToString();
			foreach( MenuBarData item in mPlugInMenuBars )
			{
				if( key == item.MenuTool.Key )
				{
					string entryKey = menuEntryID.ToString();
					foreach( KeyValuePair<Infragistics.Win.UltraWinToolbars.ToolBase, Brivelin.CyCore.PlugIn.MenuEntry> deepItem in item.ToolList )
					{					
						ToolBase helpTool = deepItem.Key;

						if( helpTool.Key == entryKey )
						{
							// This goes through SharedProps, so every instance of the entry
							// changes state. An unknown menu or entry is ignored without error.
							helpTool.SharedProps.Enabled = enable;
							return;
						}
					}
				}
			}
		}

		/// <summary>
		/// Activates the document viewer at the toolbox. The document has to be assigned before.
		/// </summary>
		public void ActivateToolboxItemDocViewer()
		{
			try
			{
				// Exceptions are logged and swallowed, so callers never see a failure to activate
				// the viewer.
				ActivateToolboxItem(this.mDrawManager);
			}
			catch( Exception ex )
			{
				// trace and continue
				Logging.Log(this, Str.Res(8486), ex.Message, LoggingType.Error);
			}
		}

		#region ViewManagment

		/// <summary>
		/// Creates a ViewCombination consisting of "ChildView" and "ViewFoil".
		/// </summary>
		/// <remarks>
		/// A ViewCombination consists of a "MDIChild" containing the view frame and a
		/// "ViewFoil", which every Foil has inside the view it is shown in. Fills
		/// document.Views.
		/// </remarks>
		/// <param name="document">the document</param>
		/// <param name="viewMan">the viewman to use</param>
		/// <param name="activeFoil">the foil to be active in this view</param>
		/// <param name="fullscreen">if true, creates a fullscreen 3d view</param>
		/// <returns>the created view</returns>
		public IView CreateView(Document document, ViewMan viewMan, BFoil activeFoil, bool fullscreen)
		{
			// Null arguments return null instead of throwing, so callers must check the result.
			if (document == null || viewMan == null || activeFoil == null)
			{
				return null;
			}
			
			MDIChild child = null;
			BView view = null;
			
			// A ViewMan2D and a ViewMan3D are tested separately. If a view manager matched both,
			// the 3D branch would run second and overwrite child and view.
			ViewMan2D viewman2d = viewMan as ViewMan2D;
			if (viewman2d != null)
			{
				child = new View2D(this, document, viewman2d);
				
				BasePropertiesCollList collList2d = new BasePropertiesCollList(null, 1);
				
				// Section views are flagged both in the constructor argument and, further down,
				// through SectionView.
				View2DProperties properties2d = new View2DProperties(viewMan is ViewManSection);
				properties2d.ObjectName = child.GetViewTitle();
				properties2d.Scale = viewman2d.Scale;
				// Each representation flag is tested with a mask, so a view manager with Exact and
				// Contour set enables both options independently.
				properties2d.Exact3DObjects = (viewman2d.RepresentationFlags & ViewMan2D.Representation2D.MeshObjectsExact) == ViewMan2D.Representation2D.MeshObjectsExact;
				properties2d.Contour3DObjects = (viewman2d.RepresentationFlags & ViewMan2D.Representation2D.MeshObjectsContour) == ViewMan2D.Representation2D.MeshObjectsContour;
				properties2d.SectionHiddenLine = (viewman2d.RepresentationFlags & ViewMan2D.Representation2D.HiddenLineSection) == ViewMan2D.Representation2D.HiddenLineSection;

				ViewManSection viewmansection = viewman2d as ViewManSection;
				if (viewmansection != null)
				{
					properties2d.SectionView = true;
					properties2d.ClipLineProps = viewmansection.ClipLineProps;
					properties2d.ClipFillProps = viewmansection.ClipDefaultFillProps;
				}

				collList2d.Add(properties2d);
				view = new BView2D(child, document, child.ViewName, new WorkingPlane(activeFoil.WorkingPlane), collList2d);
			}

			if (viewMan is ViewMan3D)
			{
				// The fullscreen flag only matters for 3D view managers. A 2D view always opens as
				// a normal MDI child.
				if (fullscreen)
				{
					child = new View3DFullscreen(this, document, viewMan as ViewMan3D);
				}
				else
				{
					child = new View3D(this, document, viewMan as ViewMan3D);
				}
				
				BasePropertiesCollList collList3d = new BasePropertiesCollList(null, 1);
				
				View3DProperties properties3d = new View3DProperties();
				properties3d.ObjectName = child.GetViewTitle();
				int id = collList3d.Add(properties3d);
			
				// The shared VisuSettings objects are added to every 3D view's property list, so
				// editing them in one view affects all of them.
				collList3d.Add(Application.VisuSettings.View);
				collList3d.Add(Application.VisuSettings.Snap3d);
				collList3d.Add(Application.VisuSettings.SunAndMoon);
				int raytraceIndex = collList3d.Add(Application.VisuSettings.Raytrace);
				collList3d.Add(Application.VisuSettings.Walkthrough);
			
				view = new BView3D(child, document, child.ViewName, new WorkingPlane(activeFoil.WorkingPlane), collList3d);
			}

			// A view manager that is neither 2D nor 3D produces no view, and nothing is registered
			// with the document.
			if (child == null)
			{
				return null;
			}
			
			// set the relationship between viewman and view//

			child.ViewMap.ActiveFoil = activeFoil;
			// ActiveFoil and ViewFoil must be set before InsertAllObjects, which fills the view
			// with the document's objects.
			child.ViewMap.ViewFoil = view;

			// initial function call to display the view's objects
			viewMan.InsertAllObjects();

			// add viewman and view to the document
			document.AddViewMan(viewMan);

			// The child is added to document.Views before the foil is registered with
			// document.AddFoil.
			document.Views.Add(child);

			// register the necessary information with the newly created active Foil.
			document.AddFoil(view, true);
						
			if (fullscreen)
			{
				// initialize fullscreen 3d
				View3D view3d = ActiveMdiChild as View3D;
				// ActiveMdiChild is the window that was active before the fullscreen form is
				// shown. Its viewpoint and renderer settings are copied so the fullscreen view
				// starts out looking the same. If that window is not a 3D view, the fullscreen
				// view keeps its defaults.
				if (view3d != null)
				{
					ViewMap3D viewMap3d = view3d.ViewMap as ViewMap3D;
					if (viewMap3d != null)
					{
						ViewMap3D viewMap = child.ViewMap as ViewMap3D;
						if (viewMap != null)
						{
							// Wenn ein Viewpoint vorhanden ist, wird dieser für die neuen 3d Fenster genutzt.
							BViewPoint viewPoint = viewMap3d.ExtractViewPoint();
							viewMap.SetViewpoint(viewPoint); // Viewpoint fuer das 3d Fenster setzen.
							
							// Einstellungen des Ausgangsfensters für das neue 3d Fenster übernehmen
							viewMap.Renderer.BackgroundColor = viewMap3d.Renderer.BackgroundColor;
							viewMap.Renderer.BackgroundImage = viewMap3d.Renderer.BackgroundImage;
							viewMap.Renderer.BackgroundMode = viewMap3d.Renderer.BackgroundMode;
							viewMap.Renderer.TopColor = viewMap3d.Renderer.TopColor;
							viewMap.Renderer.HighColor = viewMap3d.Renderer.HighColor;
							viewMap.Renderer.LowColor = viewMap3d.Renderer.LowColor;
							viewMap.Renderer.BottomColor = viewMap3d.Renderer.BottomColor;
							viewMap.Renderer.DisplayMode = viewMap3d.Renderer.DisplayMode;
							viewMap.InternalLightsOn = viewMap3d.InternalLightsOn;
							viewMap.IsOrtho = viewMap3d.IsOrtho;
						}
					}
				}
							
				// The fullscreen form is sized to the whole bounds of the screen that holds this
				// window. If no screen is found, the primary screen is used.
				Screen screen = System.Windows.Forms.Screen.FromControl(this);
				if (screen == null)
				{
					screen = Screen.PrimaryScreen;
				}
				
				Rectangle rect = screen.Bounds;

				child.Location = new Point(rect.Left, rect.Top);
				child.Size = new Size(rect.Width, rect.Height);
				// ShowDialog is modal, so CreateView does not return until the fullscreen view is
				// closed. The non-fullscreen branch returns immediately after Show.
				DialogResult result = child.ShowDialog();
			}
			else // show it...
			{
				child.Show();
			}

			// And this is all for this function...
			return child;
		}

		/// <summary>
		/// Recreates a ViewCombination consisting of "ChildView" and "ViewFoil" as it
		/// was when the document was saved. "ChildView" and "ViewMan" are still "empty",
		/// at the point where this funtions is called, each view in the views list will
		/// call a LoadFromStream function of its creator.
		/// </summary>
		/// <param name="document">the document</param>
		/// <param name="viewMan">the creator of the child view - it still has to create its objects</param>
		/// <param name="viewGuid">the Guid of the child view)</param>
		/// <param name="formProps">the properties of the child view window</param>
		/// <param name="activeFoilGuid">the Guid of the active foil</param>
		/// <param name="viewFoil">the (still empty) viewfoil of this child view</param>
		/// <returns>the child view created by this function</returns>
		public IView RecreateView(Document document, ViewMan viewMan, Guid viewGuid, Brivelin.CyGUI.Base.CyFormProps formProps, Guid activeFoilGuid, BView viewFoil)
		{
			if (document == null || viewMan == null || viewFoil == null)
			{
				return null;
			}
			
			MDIChild child = null;
			
			ViewMan2D viewman2d = viewMan as ViewMan2D;
			if (viewman2d != null)
			{
				child = new View2D(this, document, viewman2d, viewGuid, formProps);
			}
			
			// RecreateView never creates a fullscreen 3D view. A restored 3D view is always a
			// normal View3D.
			if (viewMan is ViewMan3D)
			{
				child = new View3D(this, document, viewMan as ViewMan3D, viewGuid, formProps);
			}
		
			if (child != null)
			{
				// If the saved active foil Guid no longer resolves to a foil, the first selectable
				// foil in the document group is used. If none is selectable, ActiveFoil becomes
				// null.
				BFoil actFoil = document.FindBaseObjectByGuid(activeFoilGuid) as BFoil;
				if (actFoil == null)
				{
					foreach (BaseObject obj in document.DocumentGroup.BaseObjectList)
					{
						BFoil foil = obj as BFoil;
						if (foil != null)
						{
							if (foil.IsSelectable)
							{
								actFoil = foil;
								break;
							}
						}
					}
				}

				child.ViewMap.ActiveFoil = actFoil;
				child.ViewMap.ViewFoil = viewFoil;

				// add the view to the document
				int viewChildIndex = document.Views.Add(child);

				// Missing form properties count as visible. Views saved as hidden are still added
				// to document.Views but are not shown.
				if (formProps == null || formProps.Visible)
				{
					child.Show(); // just to show it...
				}
			}

			// And this is all for this function...
			return child;
		}

		/// <summary>
		/// Closes a view.
		/// </summary>
		/// <param name="view">The view to close.</param>
		public void CloseView(IView view)
		{
			// Views are matched by reference, so only an IView that is an MDI child of this window
			// gets closed.
			foreach (Form child in this.MdiChildren)
			{
				if (child == view)
				{
					child.Close();
				}
			}
		}
		
		#endregion

		#region CustomView

		/// <summary>
		/// Adds a CustomView to the MDIParent which will have the same lifetime as the MDIForm.
		/// </summary>
		/// <remarks>
		/// This function cannot be overloaded to the IMDIParent interface. Therefore it is
		/// not reachable by plug-ins.
		/// </remarks>
		/// <param name="childView">the new custom view</param>
		public void AddCustomView(CyBaseChild childView)
		{
			// Adding a view that is already in mCustomViews does not add it a second time. The existing view
			// is made visible and brought to the front.
			foreach (CyBaseChild view in this.mCustomViews)
			{
				if (view == childView)
				{
					view.Visible = true;
					view.BringToFront();
					return;
				}
			}
			
			int index = this.mCustomViews.Add(childView);
			childView.Show();
		}

		/// <summary>
		/// Removes a CustomView from the MDIParent.
		/// </summary>
		/// <remarks>
		/// This function cannot be overloaded to the IMDIParent interface. Therefore it is
		/// not reachable by plug-ins.
		/// </remarks>
		/// <param name="childView">the custom view, which is closed in the moment</param>
		public void RemoveCustomView(CyBaseChild childView)
		{
			foreach (CyBaseChild view in this.mCustomViews)
			{
				if (view == childView)
				{
					// Close is called on the view, but the view is not removed from mCustomViews here.
					view.Close();
					return;
				}
			}
		}
		#endregion
		
		#region UndoRedo
	
		/// <summary>
		/// Adds a listbox entry to the undo list.
		/// </summary>
		/// <param name="undoText">the text of the undo entry</param>
		public void AddToUndoListBox (string undoText)
		{
			if (undoText != null)
			{
				// New entries go to index 0, so the most recent action is always at the top of the
				// list. A null text adds no entry but still enables the button.
				this.mListBox1.Items.Insert(0, undoText);
			}

			this.EnableUndoButton(true);
		}
		
		/// <summary>
		/// Adds a listbox entry to the redo list.
		/// </summary>
		/// <param name="redoText">the text of the redo entry</param>
		public void AddToRedoListBox (string redoText)
		{
			if (redoText != null)
			{
				this.mListBox2.Items.Insert(0, redoText);
			}

			this.EnableRedoButton(true);
		}

		/// <summary>
		/// Removes a listbox entry from the undo list.
		/// </summary>
		/// <param name="index">the index of the listbox entry to delete</param>
		public void RemoveFromUndoListBox(int index)
		{
			// A negative index removes nothing, but the button state is still updated from the
			// item count.
			if (index >= 0)
			{
				this.mListBox1.Items.RemoveAt(index);
			}

			// The undo button is disabled only when the list becomes empty. It is never re-enabled
			// here.
			if (this.mListBox1.Items.Count == 0)
			{
				this.EnableUndoButton(false);
			}
		}

		/// <summary>
		/// Removes a listbox entry from the redo list.
		/// </summary>
		/// <param name="index">the index of the listbox entry to delete</param>
		public void RemoveFromRedoListBox(int index)
		{
			if (index >= 0)
			{
				this.mListBox2.Items.RemoveAt(index);
			}

			if (this.mListBox2.Items.Count == 0)
			{
				this.EnableRedoButton(false);
			}
		}

		/// <summary>
		/// Clears the undo list.
		/// </summary>
		public void ClearUndoListBox()
		{
			this.mListBox1.Items.Clear();
			this.EnableUndoButton(false);
		}

		/// <summary>
		/// Clears the redo list.
		/// </summary>
		public void ClearRedoListBox()
		{
			this.mListBox2.Items.Clear();
			this.EnableRedoButton(false);
		}

		/// <summary>
		/// Enables/disables the undo button at the toolbar.
		/// </summary>
		/// <param name="enabled">Is the button enabled?</param>
		public void EnableUndoButton(bool enabled)
		{
			// This assumes the undo tool exists in the manager. If the lookup returns null,
			// accessing SharedProps throws.
			ToolBase tool = this.MainToolbarsManager.Tools[Str.Res(8499)];
			tool.SharedProps.Enabled = enabled;
		}
		
		/// <summary>
		/// Enables/disables the redo button at the toolbar.
		/// </summary>
		/// <param name="enabled">Is the button enabled?</param>
		public void EnableRedoButton(bool enabled)
		{
			ToolBase tool = this.MainToolbarsManager.Tools[Str.Res(8508)];
			tool.SharedProps.Enabled = enabled;
		}
#endregion

#endregion

#region CallbackFunction

		// Registers the MDIParent, the document loaders and writers and the document event handlers at startup.
		private void MDIParent_startup()
		{
			// Application.MDIParent is set first so that code run during the registrations that
			// follow can already reach this window.
			Application.MDIParent = this;

			// Loaders and writers are appended to the registry for each file type, so each call to
			// this method registers them again.
			IORegister documentRegister = Brivelin.PrilaZo.IO.IOManager.IORegistry[CyFileType.Document];
			// to load ...
			int ix_x_loaders = documentRegister.Loaders.Add(new Brivelin.CyCore.Serialization.DocumentLoader());
			// ... and to save cadd docs
			int ix_x_writers = documentRegister.Writers.Add(new Brivelin.CyCore.Serialization.DocumentWriter());

			// Load Symbols
			IORegister symbolRegister = Brivelin.PrilaZo.IO.IOManager.IORegistry[CyFileType.Symbol];
			symbolRegister.Loaders.Add(new SymbolLoader());

			// Export data report
			IORegister dataReportRegister = Brivelin.PrilaZo.IO.IOManager.IORegistry[CyFileType.Report];
			ReportWriter dataReport = new ReportWriter(new ReportData());
			int ix_x_writers_report = dataReportRegister.Writers.Add(dataReport);
			
			// Report template
			IORegister reportTemplateRegister = Brivelin.PrilaZo.IO.IOManager.IORegistry[CyFileType.ReportTemplate];
			reportTemplateRegister.Loaders.Add(new ReportTemplateLoader());
			
			IORegister stlRegister = Brivelin.PrilaZo.IO.IOManager.IORegistry[CyFileType.Mesh];

			// init AECManager
			AECManager.Initialize();

			// The handlers are attached with +=, so calling this method twice would run each
			// document event handler twice.
			Application.DocManager.DocumentLoaded +=new DocumentEventHandler(SetActiveDocument);
			Application.DocManager.DocumentWritten +=new DocumentEventHandler(OnDeleteDocument);
		}
#endregion
		//----------------------------------------------------
#region ToolbarEventHandler

		/// <summary>
		/// Fires an event of CyCore.MDIParentToolEventHandler.
		/// </summary>
		/// <param name="toolBase">the InstanceProps of the UltraWinToolbars Tool.</param>
		/// <returns>a <see cref="CyCore.MDIParent.MDIParentToolEventHandlerArgs.resultObject" /> object - see eMDIParentToolEventHandlerResultObjectTyp for details</returns>
		private object ToolbarToolOnUsed(Infragistics.Win.UltraWinToolbars.ToolBase toolBase)
		{
			try
			{
				// Exceptions raised while firing the event are swallowed, and the caller gets
				// null, the same as when no handler set a result.
				MDIParentToolEventHandlerArgs e = new MDIParentToolEventHandlerArgs(toolBase, MouseButtons.None,
					eMDIParentToolEventHandlerTyp.TOOLUSED);
				Application.FireMDIParentTool(e);
				return e.resultObject;
			}
			catch(Exception ex)
			{
				return null;
			}
		}

		/// <summary>
		/// Fires an event of CyCore.MDIParentToolEventHandler.
		/// </summary>
		/// <param name="toolBase">the InstanceProps of the UltraWinToolbars Tool.</param>
		/// <param name="buttons">the pressed mouse button</param>
		/// <returns>a <see cref="CyCore.MDIParent.MDIParentToolEventHandlerArgs.resultObject" /> object - see eMDIParentToolEventHandlerResultObjectTyp for details</returns>
		private object ToolbarToolOnMouseDown(Infragistics.Win.UltraWinToolbars.ToolBase toolBase, MouseButtons buttons)
		{
			try
			{
				MDIParentToolEventHandlerArgs e = new MDIParentToolEventHandlerArgs(toolBase, buttons,
					eMDIParentToolEventHandlerTyp.MOUSEDOWN);
				Application.FireMDIParentTool(e);
				return e.resultObject;
			}
			catch(Exception ex)
			{
				return null;
			}
		}

		/// <summary>
		/// Fires an event of CyCore.MDIParentToolEventHandler when the mouse is moved over a tool in a toolbar.
		/// </summary>
		/// <param name="toolBase">the InstanceProps of the UltraWinToolbars Tool.</param>
		/// <param name="buttons">the pressed mouse button</param>
		/// <returns>a <see cref="CyCore.MDIParent.MDIParentToolEventHandlerArgs.resultObject" /> object - see eMDIParentToolEventHandlerResultObjectTyp for details</returns>
		private object ToolbarToolOnMouseMove(Infragistics.Win.UltraWinToolbars.ToolBase toolBase, MouseButtons buttons)
		{
			try
			{
				MDIParentToolEventHandlerArgs e = new MDIParentToolEventHandlerArgs(toolBase, buttons,
					eMDIParentToolEventHandlerTyp.MOUSEMOVE);
				Application.FireMDIParentTool(e);
				return e.resultObject;
			}
			catch(Exception ex)
			{
				return null;
			}
		}
		
		/// <summary>
		/// Fires an event of CyCore.MDIParentToolEventHandler.
		/// </summary>
		/// <param name="toolBase">the InstanceProps of the UltraWinToolbars Tool.</param>
		/// <param name="buttons">the pressed mouse button</param>
		/// <returns>a <see cref="CyCore.MDIParent.MDIParentToolEventHandlerArgs.resultObject" /> object - see eMDIParentToolEventHandlerResultObjectTyp for details</returns>
		private object ToolbarToolOnMouseUp(Infragistics.Win.UltraWinToolbars.ToolBase toolBase, MouseButtons buttons)
		{
			try
			{
				MDIParentToolEventHandlerArgs e = new MDIParentToolEventHandlerArgs(toolBase, buttons,
					eMDIParentToolEventHandlerTyp.MOUSEUP);
				Application.FireMDIParentTool(e);
				return e.resultObject;
			}
			catch(Exception ex)
			{
				return null;
			}
		}
#endregion
		//----------------------------------------------------
	}
}
