/*
 * Builds the main window's toolbar and menu tools from plug-in tool and menu descriptions, fills
 * the culture menu, runs a named-pipe listener that hands incoming document names to the UI
 * thread, and restores saved layout settings. Most tools are first registered in
 * MainToolbarsManager.Tools and then placed by key on a toolbar or popup menu, so the shared tool
 * and its per-toolbar instance are set up separately. The field mShownSubTools records tools made
 * visible by _UpdateToolbarRelatedTools so _HideLastItemThatInsterted can hide them again. Menu
 * tools are paired with their MenuEntry so enabling can later follow whether a document is open.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyCore;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Settings;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Win32;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabbedMdi;
using Infragistics.Win.UltraWinToolbars;
using Application = Brivelin.CyCore.Application;
using ToolClickEventHandler = Brivelin.CyCore.PlugIn.ToolClickEventHandler;

namespace Brivelin.CyApp
{
	/// <summary>
	/// Derived form for the MDI parent.
	/// </summary>
	public partial class MDIParent : Form, IMDIParent
	{
		#region Private Properties
		/// <summary>
		/// True whenever Application.UsageModeComponent is set, whatever that object holds.
		/// </summary>
		internal bool IsEditorOnly
		{
			get
			{
				bool retVal = false;

				if( Application.UsageModeComponent != null )
					retVal = true;

				return retVal;
			}
		}
		#endregion Private Properties

		#region Private Methods
		/// <summary>
		/// Offers a culture only when a folder directly beside the executable carries its exact
		/// name, and always offers en-US. For example, with folders "de-DE" and "bin", only German
		/// and en-US appear.
		/// </summary>
		private void _AddCulturesListToToolbarMenu()
		{
			// Tool-click events stay off while tools are added and checked, so checking the saved
			// culture is not handled as a user click; finally turns them back on even after an
			// error.
			MainToolbarsManager.EventManager.SetEnabled( ToolbarEventIds.ToolClick, false );

			try
			{
				PopupMenuTool culturesMenu = MainToolbarsManager.Tools[A.MR.L(4660)] as PopupMenuTool;
				if( culturesMenu != null )
				{
					// add localized product path to search (i.e. .../Culture_en-US)
					string selectedCultureName = "en-US";
					// The stored value replaces the en-US default passed in.
					selectedCultureName = RegistryAccess.GetStringRegistryValue( A.MR.L(4660), selectedCultureName );

					CultureInfo[] ci = CultureInfo.GetCultures( CultureTypes.SpecificCultures );

					List<string> localizedResPaths = new List<string>( Directory.GetDirectories( Path.GetDirectoryName( System.Windows.Forms.Application.ExecutablePath ) ) );
					for( int i = 0; i < localizedResPaths.Count; i++ )
					{
						// Reduces each full path to its last folder name so it can be compared
						// with CultureInfo.Name.
						localizedResPaths[i] = Path.GetFileName( localizedResPaths[i] );
					}

					// Puts en-US in the list even when no en-US folder exists.
					if( !localizedResPaths.Contains( "en-US" ) )
					{
						localizedResPaths.Insert( 0, "en-US" );
					}

					// The outer loop runs over cultures, so menu order follows GetCultures rather
					// than folder order, and folder names that are not specific culture names are
					// ignored.
					for( int i = 0; i < ci.Length; i++ )
					{
						foreach( string str in localizedResPaths )
						{
							if( Path.GetFileName( str ) == ci[i].Name )
							{
								StateButtonTool sbt = new StateButtonTool( ci[i].Name );
								sbt.MenuDisplayStyle = StateButtonMenuDisplayStyle.DisplayCheckmark;
								sbt.SharedProps.Caption = ci[i].DisplayName;
								MainToolbarsManager.Tools.Add( sbt );
								int index = culturesMenu.Tools.Add( sbt );
								// The button key equals the culture name, so culturesMenu.Tag ends
								// up holding the selected culture's name.
								if( ci[i].Name == selectedCultureName )
								{
									// this is selected culture, check it
									culturesMenu.Tag = sbt.Key;
									sbt.Checked = true;
								}
								break;
							}
						}
					}
				}
			}
			catch( Exception ex )
			{
				// Errors are only logged, which can leave the menu partly filled.
				Logging.Log( this, "Error building culture toolbar menu", ex.Message, LoggingType.Error );
			}
			finally
			{
				MainToolbarsManager.EventManager.SetEnabled( ToolbarEventIds.ToolClick, true );
			}
		}

		/// <summary>
		/// Runs on the listener thread: it opens a server pipe with a 4096 buffer and handles one
		/// client at a time, reading one message, passing it to the UI thread and disconnecting.
		/// Any exception ends the loop silently and no further messages are received.
		/// </summary>
		private void _CreateMDIWinPipe()
		{
			try
			{
				mAEIManagedPipe = new ManagedPipe( "CyStartEventPipe", ManagedPipe.ManagedPipeType.Server,
					ManagedPipe.BlockingMode.Wait, 4096 );
				mAEIManagedPipe.Open();

				while( true )
				{
					mAEIManagedPipe.WaitForClientToConnect();
					string msg = mAEIManagedPipe.Receive();
					if( msg != null )
					{
						// The shared field is read by _OpenMDIWinPipeFirstDocument; Invoke waits
						// for that call to finish, so the next message cannot overwrite the name
						// before it is handled.
						mEditedDocumentAuxFilename = msg;
						this.Invoke( new MethodInvoker( _OpenMDIWinPipeFirstDocument ) );
					}
					mAEIManagedPipe.DisconnectClient();
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// A background thread does not keep the process alive once the main window closes.
		/// </summary>
		private void _CreateMDIWinPipeListener()
		{
			try
			{
				mManagedPipeThread = new Thread( new ThreadStart( _CreateMDIWinPipe ) );
				mManagedPipeThread.IsBackground = true;
				mManagedPipeThread.Start();
			}
			catch
			{
			}
		}

		/// <summary>
		/// Takes icon, title bar text and background image from the version resources.
		/// </summary>
		private void _InitDocumentFormUIFromStorage()
		{
			this.Icon = VersionResources.AppIcon;
			this.Text = Application.GetTitleBar;
			this.BackgroundImage = VersionResources.Background;
		}

		/// <summary>
		/// Does nothing when there is no active child or it is not an MDIChild; any error is shown
		/// in a message box.
		/// </summary>
		private void _ToolAbort()
		{
			try
			{
				MDIChild childWindow = this.ActiveMdiChild as MDIChild;
				if( childWindow != null )
				{
					childWindow.Document.ToolStack.AbortAllTools();
				}
			}
			catch( Exception ex )
			{
				MessageBox.Show( ex.Message );
			}
		}

		/// <summary>
		/// A null toolData throws before the try, so the caller sees it; errors from the handler
		/// itself are shown and logged, never rethrown.
		/// </summary>
		private void _ButtonToolClick( ToolsData toolData, CategoryToolsData categoryData )
		{
			if( toolData == null )
				throw new BaseArgumentNullException( "toolData" );

			try
			{
				toolData.DefaultRightClickHandler();
			}
			catch( Exception ex )
			{
				// The plug-in's name is used as caption when present; otherwise the default
				// caption string stays.
				string caption = ResourceHelper.GetString( "$$$defaultCaption" );
				if( categoryData != null )
					if( categoryData.CategoryPlugIn != null )
						if( categoryData.CategoryPlugIn.Name != null )
							caption = categoryData.CategoryPlugIn.Name;

				string title = ResourceHelper.GetString( "$$MessageBoxCaption" );
				// The format string receives caption, exception message and stack trace in that
				// order.
				string message = string.Format( ResourceHelper.GetString( "$$ToolExceptionMessage" ), caption, ex.Message, ex.StackTrace );

				DialogResult dr = MessageBox.Show( message, title, MessageBoxButtons.OK, MessageBoxIcon.Error );
				Logging.Log( this, message, LoggingType.Error );
			}
		}

		/// <summary>
		/// Dispatches on the handler's delegate type: a click handler first makes the tool's object
		/// visible in the active view when toolData is given, a right-click handler is called
		/// directly, and any other type is ignored.
		/// </summary>
		private void _ButtonToolClick( object toolHandler, IView activeView, Guid toolGuid, CategoryToolsData categoryData, ToolsData toolData )
		{
			if( toolHandler == null )
				throw new BaseArgumentNullException( "toolHandler" );

			try
			{
				if( toolHandler is ToolClickEventHandler )
				{
					if( toolData != null )
						toolData.EnsureObjectVisibility( activeView );

					( toolHandler as ToolClickEventHandler ).Invoke( activeView, toolGuid );
				}
				else if( toolHandler is ToolRightClickEventHandler )
				{
					( toolHandler as ToolRightClickEventHandler ).Invoke( activeView, toolGuid );
				}
			}
			catch( Exception ex )
			{
				string caption = ResourceHelper.GetString( "$$$defaultCaption" );
				if( categoryData != null )
					if( categoryData.CategoryPlugIn != null )
						if( categoryData.CategoryPlugIn.Name != null )
							caption = categoryData.CategoryPlugIn.Name;

				string title = ResourceHelper.GetString( "$$MessageBoxCaption" );
				string message = string.Format( ResourceHelper.GetString( "$$ToolExceptionMessage" ), caption, ex.Message, ex.StackTrace );


				DialogResult dr = MessageBox.Show( message, title, MessageBoxButtons.OK, MessageBoxIcon.Error );
				Logging.Log( this, message, LoggingType.Error );
			}
		}

		/// <summary>
		/// Unknown tool types return without adding anything. firstOneInGroup is passed by
		/// reference and cleared after the first tool created, so across a series of calls only the
		/// first tool forces a group break.
		/// </summary>
		private void _CreateNewToolFromToolsData( ref bool firstOneInGroup, ImageList imageList, ToolsData toolsEntry )
		{
			ToolBase currentTool;
			Infragistics.Win.Appearance toolAppearance = new Infragistics.Win.Appearance();

			if( toolsEntry.ToolType == ToolsData.TypeOfTool.CheckButton )
				currentTool = new StateButtonTool( toolsEntry.ToolID.ToString() );
			else if( toolsEntry.ToolType == ToolsData.TypeOfTool.PushButton )
				currentTool = new ButtonTool( toolsEntry.ToolID.ToString() );
			else if( toolsEntry.ToolType == ToolsData.TypeOfTool.PopupButton )
			{
				currentTool = new PopupMenuTool( toolsEntry.ToolID.ToString() );
				( currentTool as PopupMenuTool ).DropDownArrowStyle = DropDownArrowStyle.Segmented;
			}
			else
				currentTool = null;

			if( currentTool == null )
				return;

			// ToolImageIndex must be a valid index into imageList.
			toolAppearance.Image = imageList.Images[toolsEntry.ToolImageIndex];
			currentTool.SharedProps.AppearancesSmall.Appearance = toolAppearance;
			currentTool.SharedProps.Caption = toolsEntry.ToolName;
			currentTool.SharedProps.CustomizerCaption = toolsEntry.ToolName;
			MainToolbarsManager.Tools.Add( currentTool );

			ToolBase tb;
			// The tool goes on the category toolbar by key, and that instance is hidden below.
			tb = mCategoryToolsToolbar.Tools.AddTool( currentTool.Key );
			if( toolsEntry.ToolBarSetting == eToolBarSetting.invisible )
			{
				A.ToolBarSettingsApplier.ApplySetting( toolsEntry.ToolID.ToString(), toolsEntry.ToolBarSetting, MainToolbarsManager.Tools );
			}
			ToolBase tbb = mCategoryToolsToolbar.Tools[currentTool.Key];
			tbb.InstanceProps.Visible = DefaultableBoolean.False;
			// The entry's FirstInGroup is applied first and overridden to true when this is the
			// first tool of the group.
			tbb.InstanceProps.IsFirstInGroup = toolsEntry.FirstInGroup;

			if( firstOneInGroup )
			{
				tbb.InstanceProps.IsFirstInGroup = true;
				firstOneInGroup = false;
			}

			// For a popup button each sub entry becomes an item of its dropdown; entries of other
			// types are skipped.
			if( toolsEntry.ToolType == ToolsData.TypeOfTool.PopupButton && toolsEntry.SubOrHowTools != null )
			{
				foreach( ToolsData subToolsEntry in toolsEntry.SubOrHowTools )
				{
					ToolBase currentSubTool;
					Infragistics.Win.Appearance subToolAppearance = new Infragistics.Win.Appearance();

					if( subToolsEntry.ToolType == ToolsData.TypeOfTool.CheckButton )
						currentSubTool = new StateButtonTool( subToolsEntry.ToolID.ToString() );
					else if( subToolsEntry.ToolType == ToolsData.TypeOfTool.PushButton )
						currentSubTool = new ButtonTool( subToolsEntry.ToolID.ToString() );
					else if( subToolsEntry.ToolType == ToolsData.TypeOfTool.PopupButton )
						currentSubTool = new PopupMenuTool( subToolsEntry.ToolID.ToString() );
					else
						continue;

					subToolAppearance.Image = imageList.Images[subToolsEntry.ToolImageIndex];
					currentSubTool.SharedProps.AppearancesSmall.Appearance = subToolAppearance;
					currentSubTool.SharedProps.Caption = subToolsEntry.ToolName;
					currentSubTool.SharedProps.CustomizerCaption = subToolsEntry.ToolName;
					// The first sub entry, found by reference, is checked when it is a state
					// button, so it starts as the selected choice.
					if( subToolsEntry == toolsEntry.SubOrHowTools[0] )
					{
						if( currentSubTool is StateButtonTool )
							( currentSubTool as StateButtonTool ).Checked = true;
					}

					int index = MainToolbarsManager.Tools.Add( currentSubTool );
					ToolBase stb = ( currentTool as PopupMenuTool ).Tools.AddTool( currentSubTool.Key );
					( currentTool as PopupMenuTool ).Tools[currentSubTool.Key].InstanceProps.IsFirstInGroup = subToolsEntry.FirstInGroup;
					// A sub entry's own children are not added to the dropdown; the helper places
					// them hidden on the main toolbar.
					if( subToolsEntry.SubOrHowTools != null )
						this._CreateMoreToolsForPopupMenuRecursively( imageList, subToolsEntry );
				}
			}
			else if( toolsEntry.SubOrHowTools != null )
			{
				// Sub entries of non-popup tools also go hidden onto the main toolbar rather than
				// into a menu.
				this._CreateMoreToolsForPopupMenuRecursively( imageList, toolsEntry );
			}
		}

		/// <summary>
		/// Sets Enabled on every plug-in menu tool that is document related or has no MenuEntry;
		/// popup submenus keep their state.
		/// </summary>
		private void _DoDocumentRelatedEnableOrDisable( bool enableOrDisable )
		{
			foreach( MenuBarData container in mPlugInMenuBars )
			{
				if( container != null )
				{
					foreach( KeyValuePair<ToolBase, MenuEntry> kvp in container.ToolList )
					{
						ToolBase tb = kvp.Key;
						MenuEntry me = kvp.Value;

						if( tb != null )
						{
							if( !( tb is PopupMenuTool ) )
							{
								if( me == null || ( me.DocumentRelated ) )
								{
									tb.SharedProps.Enabled = enableOrDisable;
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Builds a tool from a MenuEntry, registers it with the toolbars manager and appends the
		/// tool with its entry to container. Returns null for a null entry or an unknown entry
		/// type.
		/// </summary>
		private ToolBase _GetNewTool( MenuEntry entry, ImageList imageList, List<KeyValuePair<ToolBase, MenuEntry>> container )
		{
			if( entry == null )
				return null;

			ToolBase newTool = null;
			Infragistics.Win.Appearance toolAppearance = new Infragistics.Win.Appearance();
			bool bEnabled = true;
			// Document-related entries start disabled while no document is open.
			if( Application.DocList.Count == 0 )
				bEnabled = false;

			if( entry.MenuEntryType == MenuEntry.EntryType.Entry )
			{
				ButtonTool bt = new ButtonTool( entry.EntryID.ToString() );
				if( entry.DocumentRelated )
					bt.SharedProps.Enabled = bEnabled;

				newTool = bt;
				int index = MainToolbarsManager.Tools.Add( newTool );
				container.Add( new KeyValuePair<ToolBase, MenuEntry>( newTool, entry ) );
			}
			else if( entry.MenuEntryType == MenuEntry.EntryType.StateEntry )
			{
				StateButtonTool sbt = new StateButtonTool( entry.EntryID.ToString() );
				if( entry.DocumentRelated )
					sbt.SharedProps.Enabled = bEnabled;

				if( entry.ImageIndex < 0 )
				{
					// no image; we push text only
					sbt.MenuDisplayStyle = StateButtonMenuDisplayStyle.DisplayCheckmark;
				}
				else
				{
					sbt.MenuDisplayStyle = StateButtonMenuDisplayStyle.DisplayToolImage;
				}

				if( entry.InitiallyChecked )
				{
					sbt.Checked = true;
				}

				newTool = sbt;
				MainToolbarsManager.Tools.Add( newTool );
				container.Add( new KeyValuePair<ToolBase, MenuEntry>( newTool, entry ) );
			}
			else if( entry.MenuEntryType == MenuEntry.EntryType.SubMenu )
			{
				PopupMenuTool pmt = new PopupMenuTool( entry.EntryID.ToString() );
				pmt.DropDownArrowStyle = DropDownArrowStyle.None;

				newTool = pmt;
				MainToolbarsManager.Tools.Add( newTool );

				// Children are built first, so container gets them before the submenu: a submenu S
				// with entries A and B yields A, B, S. Children that come back null are left out
				// of the menu.
				foreach( MenuEntry subEntry in entry.SubMenuEntries )
				{
					ToolBase retval = _GetNewTool( subEntry, imageList, container );
					if( retval != null )
					{
						ToolBase stb = pmt.Tools.AddTool( retval.Key );
					}
				}
				container.Add( new KeyValuePair<ToolBase, MenuEntry>( newTool, entry ) );
			}
			else
			{
				return null;
			}

			if( newTool != null )
			{
				// A negative ImageIndex means text only; the appearance is assigned in either
				// case, with no image when there is none.
				if( entry.ImageIndex >= 0 )
				{
					toolAppearance.Image = imageList.Images[entry.ImageIndex];
					newTool.SharedProps.DisplayStyle = ToolDisplayStyle.ImageOnlyOnToolbars;
				}
				else
				{
					newTool.SharedProps.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
				}

				newTool.SharedProps.AppearancesSmall.Appearance = toolAppearance;
				newTool.SharedProps.Caption = entry.Text;
				newTool.SharedProps.CustomizerCaption = entry.Text;
			}

			return newTool;
		}

		/// <summary>
		/// Goes one level down: each direct sub entry is created, and only the first is asked to
		/// start checked.
		/// </summary>
		private void _CreateMoreToolsForPopupMenuRecursively( ImageList imageList, ToolsData toolsEntry )
		{
			foreach( ToolsData subToolsEntry in toolsEntry.SubOrHowTools )
			{
				_CreateMoreToolsForPopupMenu( imageList, subToolsEntry, subToolsEntry == toolsEntry.SubOrHowTools[0] );
			}
		}

		/// <summary>
		/// Creates a hidden tool on the main toolbar. When a tool with the same key is already
		/// registered nothing is added, so repeated entries appear once; errors are shown in a
		/// message box.
		/// </summary>
		private void _CreateMoreToolsForPopupMenu( ImageList imageList, ToolsData toolsEntry, bool setChecked )
		{
			ToolBase currentHowTool;
			Infragistics.Win.Appearance toolAppearance = new Infragistics.Win.Appearance();

			if( toolsEntry.ToolType == ToolsData.TypeOfTool.CheckButton )
				currentHowTool = new StateButtonTool( toolsEntry.ToolID.ToString() );
			else if( toolsEntry.ToolType == ToolsData.TypeOfTool.PushButton )
				currentHowTool = new ButtonTool( toolsEntry.ToolID.ToString() );
			else if( toolsEntry.ToolType == ToolsData.TypeOfTool.PopupButton )
				currentHowTool = new PopupMenuTool( toolsEntry.ToolID.ToString() );
			else
				return;

			toolAppearance.Image = imageList.Images[toolsEntry.ToolImageIndex];
			currentHowTool.SharedProps.AppearancesSmall.Appearance = toolAppearance;
			currentHowTool.SharedProps.Caption = toolsEntry.ToolName;
			currentHowTool.SharedProps.CustomizerCaption = toolsEntry.ToolName;
			// Visible is set on the tool before it is added, and the main toolbar instance is
			// created from it afterwards.
			currentHowTool.InstanceProps.Visible = DefaultableBoolean.False;

			if( setChecked )
			{
				if( currentHowTool is StateButtonTool )
					( currentHowTool as StateButtonTool ).Checked = true;
			}

			try
			{
				if( !MainToolbarsManager.Tools.Exists( currentHowTool.Key ) )
				{
					int index = MainToolbarsManager.Tools.Add( currentHowTool );
					ToolBase tb = mMainToolbar.Tools.AddTool( currentHowTool.Key );
					if( toolsEntry.ToolBarSetting == eToolBarSetting.invisible )
					{
						A.ToolBarSettingsApplier.ApplySetting( toolsEntry.ToolID.ToString(), toolsEntry.ToolBarSetting, MainToolbarsManager.Tools );
					}

					if( tb != null )
					{
						if( toolsEntry.FirstInGroup )
						{
							tb.InstanceProps.IsFirstInGroup = true;
						}
					}
				}
			}
			catch( Exception ex )
			{
				MessageBox.Show( ex.Message );
			}
		}

		/// <summary>
		/// Hides every tool recorded in mShownSubTools and empties the list; does nothing when the
		/// list is null.
		/// </summary>
		private void _HideLastItemThatInsterted()
		{
			if( mShownSubTools != null )
			{
				for( int i = 0; i < mShownSubTools.Count; i++ )
				{
					ToolBase currentTool = mShownSubTools[i] as ToolBase;
					if( currentTool != null )
					{
						currentTool.InstanceProps.Visible = DefaultableBoolean.False;
					}
				}
				mShownSubTools.Clear();
			}
		}

		/// <summary>
		/// Hides all tools on the modification toolbar except the first one, at index 0.
		/// </summary>
		private void _HideLastItemThatInsterted2()
		{
			for( int i = 1; i < mModificationToolbar.Tools.Count; i++ )
			{
				mModificationToolbar.Tools[i].InstanceProps.Visible = DefaultableBoolean.False;
			}
		}

		/// <summary>
		/// Enabling also shows the tool and records it in mShownSubTools; disabling hides it and
		/// removes it from that list. A null tool is ignored.
		/// </summary>
		private void _UpdateToolbarRelatedTools( ToolBase tool, bool bFlag )
		{
			if( tool == null )
				return;

			tool.SharedProps.Enabled = bFlag;

			if( bFlag )
			{
				tool.InstanceProps.Visible = DefaultableBoolean.True;
				int i = mShownSubTools.Add( tool );
			}
			else
			{
				tool.InstanceProps.Visible = DefaultableBoolean.False;
				mShownSubTools.Remove( tool );
			}
		}

		private void _LoadSettings()
		{
			// Every restore step below is skipped when this category is not found.
			CyConfigCategory savedSetting = GlobalConfig.Categories[MDIParentPath, true];
			if( savedSetting != null )
			{
				#region Get MRU List
				// clear them all first
				ListTool lt = MainToolbarsManager.Tools[A.MR.L(6102)] as ListTool;
				if( lt != null && lt.ListToolItems != null )
				{
					lt.ListToolItems.Clear();

					CyConfigOption option = null;

					// Reads MRUPath_0 up to MaxItemsToDisplay minus one; missing slots are
					// skipped, not treated as the end. An item is kept only when Key and Path are
					// both non-empty and a file exists at Key, so with 4 slots and one deleted
					// file, three items remain.
					int j = 0;
					while( j < lt.MaxItemsToDisplay )
					{
						string pos = @"MRUPath_" + j;

						CyConfigCategory mruN = savedSetting.Categories[pos, false];
						if( mruN != null )
						{
							string key = "";
							string data = "";

							option = mruN.Options["Key", false];
							if( option != null )
								key = option.Value != null ? (string) option.Value : "";

							option = mruN.Options["Path", false];
							if( option != null )
								data = option.Value != null ? (string) option.Value : "";

							if( key != string.Empty && data != string.Empty )
							{
								if( File.Exists( key ) )
								{
									ListToolItem item = lt.ListToolItems.Add( key, data );
								}
							}
						}
						j++;
					}
				}
				#endregion Get MRU List

				CyConfigCategory catToolbar;
				int k = 0;
				// Reads Toolbar_0, Toolbar_1 and so on until the first missing index, so a gap
				// ends the scan; a key the toolbars manager does not accept is logged and that
				// toolbar is skipped.
				do
				{
					string catName = @"Toolbar_" + k;

					catToolbar = savedSetting.Categories[catName, false];
					if( catToolbar != null )
					{
						UltraToolbar ultraToolbar = null;

						CyConfigOption option = catToolbar.Options["Key", false];
						if( option != null )
						{
							if( option.Value != null )
							{
								try
								{
									string toolbarKey = (string) option.Value;
									ultraToolbar = MainToolbarsManager.Toolbars[toolbarKey];
								}
								catch( Exception ex )
								{
									ultraToolbar = null;
									Logging.Log( this, "Failed to load saved toolbar setting", ex, LoggingType.Error );
								}
							}
						}

						if( ultraToolbar != null )
						{
							// Options that are absent keep these values: the default enum value,
							// row and column 0, empty size and point.
							DockedPosition position = default( DockedPosition );
							int x = 0;
							int y = 0;
							Size size = new Size();
							Point floatingLocation = new Point();

							option = catToolbar.Options["DockStyle", false];
							if( option != null )
							{
								if( option.Value != null )
									position = (DockedPosition) option.Value;
							}

							option = catToolbar.Options["X", false];
							if( option != null )
							{
								if( option.Value != null )
									x = (int) option.Value;
							}
							option = catToolbar.Options["Y", false];
							if( option != null )
							{
								if( option.Value != null )
									y = (int) option.Value;
							}

							option = catToolbar.Options["FLocation", false];
							if( option != null )
							{
								if( option.Value != null )
									floatingLocation = (Point) option.Value;
							}

							option = catToolbar.Options["Size", false];
							if( option != null )
							{
								if( option.Value != null )
									size = (Size) option.Value;
							}

							// Floating location and size are applied before the docked position,
							// row and column.
							ultraToolbar.FloatingLocation = floatingLocation;
							ultraToolbar.FloatingSize = size;
							ultraToolbar.DockedPosition = position;
							ultraToolbar.DockedRow = y;
							ultraToolbar.DockedColumn = x;
						}
					}
					k++;
				}
				while( catToolbar != null );

				CyConfigCategory recentMaterials = savedSetting.Categories["RecentMaterials", false];
				if( recentMaterials != null )
				{
					CyConfigOption option = null;

					// At most 20 entries, material0 to material19, stopping at the first missing
					// one; a non-int MatIndex leaves the index at 0.
					for( int k1 = 0; k1 < 20; k1++ )
					{
						string catName = "material" + k1.ToString();

						CyConfigCategory catMatHistory = recentMaterials.Categories[catName, false];
						if( catMatHistory == null )
							break;

						string sMatName = "";
						int matIndex = 0;

						option = catMatHistory.Options["MatName", false];
						if( option != null && option.Value != null )
						{
							sMatName = option.Value as string;
						}

						option = catMatHistory.Options["MatIndex", false];
						if( option != null )
						{
							if( option.Value != null )
								if( option.Value is int )
									matIndex = (int) option.Value;
						}

						if( sMatName.Length > 0 )
						{
							// Items are appended to the existing used-materials list, which is not
							// cleared first.
							Application.Settings.Common.UsedMaterials.Add( new UsedMaterialItem( sMatName, matIndex ) );
						}
					}
				}

				CyConfigOption enableMDITabs = savedSetting.Options["EnableMDIDocumentTabs"];
				if( enableMDITabs != null )
				{
					if( enableMDITabs.Value != null )
					{
						mTabbedMdiManager.Enabled = (bool) enableMDITabs.Value;
						// The ViewDocumentTabs button is checked to match the restored tab state.
						StateButtonTool tool = this.MainToolbarsManager.Tools["ViewDocumentTabs"] as StateButtonTool;
						if( tool != null )
						{
							tool.Checked = mTabbedMdiManager.Enabled;
						}
					}
				}

				// The whole saved category is passed on so IOManager can read its own MRU paths
				// from it.
				IOManager.LoadMRUPaths( savedSetting );
			}
		}
		#endregion Private Methods
	}
}
