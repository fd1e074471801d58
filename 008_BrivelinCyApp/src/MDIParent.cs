/*
 * Starts the application and hosts its main MDI window. Main deletes temporary files listed in the
 * registry, picks the UI culture from the registry or a selection dialog, and initializes the core
 * services, scene manager and plug-ins in a fixed order. It then builds the form, calls
 * PostInitialize and runs the message loop inside a DDE scope, with an emergency save of all
 * documents if the loop throws. The constructor caches toolbars and tools by key for later use.
 * WndProc reacts to display changes and to a registered cross-process message that loads a
 * transfer file and pushes a placement tool onto the active document's tool stack.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Threading;
using System.Globalization;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinTabbedMdi;
using Infragistics.Win.Misc;
using Infragistics.Win.AppStyling;
using Brivelin.MeltaBex;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Win32;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Files;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Tools;
using Brivelin.CyCatalog;
using Brivelin.CyCore.Printing;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyDocMan.Forms;
using Brivelin.CyAEC;
using Application = System.Windows.Forms.Application;
using Core = Brivelin.CyCore;

namespace Brivelin.CyApp
{
	/// <summary>
	/// This is the MDI-ParentClass. It contains the logic for the initialization, the main menu
	/// and other application management.
	/// </summary>
	public partial class MDIParent : Form, IMDIParent
	{
		#region Field

		/// <summary>
		/// Registry value holding the culture name, such as "de-DE", that Main applies to the UI
		/// thread at startup.
		/// </summary>
		internal const string cREG_VALUE_LANGUAGE = "Language";
		internal const string cDEFAULT_LANGUAGE = "de-DE";
		/// <summary>
		/// Registry flag read by Main: while it reads "false", or is missing, the language dialog
		/// is shown at every start.
		/// </summary>
		internal const string cREG_VALUE_LANGUAGE_CHOSEN = "ChooseLanguageAlready";

		/// <summary>
		/// Collections created in the constructor; they are readonly, so the instances live as long
		/// as the form.
		/// </summary>
		private readonly ArrayList mOpenedViewLists;
		private readonly ArrayList mOpenedDocumentLists;
		private readonly ArrayList mHPTabMenus;
		private readonly Hashtable mRuntimeMenus;
		private readonly Hashtable mOldToolbarStates;
		private readonly ArrayList mOldFormerActiveTools;
		private ICyPersistFormProps mPersistProps;

		// Catalog
		private StringObjectDictionary mCatalogItems1;
		private StringObjectDictionary mCatalogItems2;
		private StringObjectDictionary mCatalogItems3;
		private StringObjectDictionary mCatalogItems4;

		/// <summary>
		/// Created in the constructor; its cMESSAGE_NAME_UI_SYNC constant names the registered
		/// window message handled in WndProc.
		/// </summary>
		private readonly ApplicationMessageMonitor mApplicationMessageMonitor;
		/// <summary>
		/// Holds the message id that RegisterWindowMessage returns in Main, before the form exists;
		/// WndProc compares each incoming message with it. Because Windows gives the same id to
		/// every process registering the same name, a client can post it to this window.
		/// </summary>
		private static int mUISyncronizationFromClient = 0;

		// ManagedPipe communication for document synchronization
		private ManagedPipe mAEIManagedPipe;

		private Thread mManagedPipeThread;
		/// <summary>
		/// Path of the transfer file that WndProc loads when a PlaceObject synchronization message
		/// arrives; if no file exists at this path, the message is ignored.
		/// </summary>
		private string mEditedDocumentAuxFilename;
		private bool mInitializeMessageProcessed;
		private readonly TrackChangesStatusMessage mTrackChangesStatusMessage;
		private readonly TrackChangesConfirmMessage mTrackChangesConfirmMessage;
		/// <summary>
		/// True while a WM_CLOSE (0x0010) is being handled, including any messages nested inside
		/// it; IsApplicationClosing reports this flag.
		/// </summary>
		private bool mInsideWndProc;
		private bool mApplicationClosing;
		private bool mEnableBlockingMessageShow;
		private string mAppMessageBoxTag;
		private readonly PrintDocument mPrintDocument = new PrintDocument();

		// MDI parent path
		public readonly string MDIParentPath = @"";

		// Form components
		private DrawManager mDrawManager;
		private DockableControlPane mDockableControlPane;
		private IContainer components;
		protected UltraToolbarsManager MainToolbarsManager;
		internal UltraStatusBar mStatusBar;
		private UltraToolbarsDockArea _MDIParent_Toolbars_Dock_Area_Left;
		private UltraToolbarsDockArea _MDIParent_Toolbars_Dock_Area_Right;
		private UltraToolbarsDockArea _MDIParent_Toolbars_Dock_Area_Top;
		private UltraToolbarsDockArea _MDIParent_Toolbars_Dock_Area_Bottom;

		// Toolbars and their tools
		private UltraToolbar mMainToolBar;
		private UltraToolbar mWizardToolBar;
		private UltraToolbar mApplViewControlToolBar;
		private UltraToolbar mPropToolBar;
		private UltraToolbar mViewControlToolBar;
		private UltraToolbar mRuleMarkerToolBar;
		private UltraToolbar mInsideFittingToolBar;
		private UltraToolbar mSchemaOperationsToolBar;
		private UltraToolbar mDimensionToolBar;
		private StateButtonTool mCtlSnapObjectButton;
		private PopupMenuTool mCtlSnapPopupTool;
		private PopupMenuTool mViewsPopupMenu;

		// Status bar panels
		private UltraStatusPanel mInfoPanel;
		private UltraStatusPanel mNorthPanel;
		private UltraStatusPanel mEastPanel;
		private UltraStatusPanel mHeightPanel;

		private ComboBoxTool mPropComboBox;
		private ImageList mToolImageList;
		private UltraTabbedMdiManager mTabbedMdiManager;
		private UltraDockManager mDockManager;
		private UnpinnedTabArea _MDIParentUnpinnedTabAreaLeft;
		private UnpinnedTabArea _MDIParentUnpinnedTabAreaRight;
		private UnpinnedTabArea _MDIParentUnpinnedTabAreaTop;
		private UnpinnedTabArea _MDIParentUnpinnedTabAreaBottom;
		private AutoHideControl _MDIParentAutoHideControl;
		private WindowDockingArea windowDockingArea1;
		private DockableWindow dockableWindow1;
		private ListView mCatalogListView;
		private Catalog mCatalog;
		private ImageList mCatalogImageList;
		private ListBox mListBox1;
		private TextBox mTextBox1;
		private UltraGroupBox mGroupBox1;
		private UltraGroupBox mGroupBox2;
		private ListBox mListBox2;
		private TextBox mTextBox2;

		#endregion Field

		#region Construction/destruction

		public MDIParent()
		{
			// Set before InitializeComponent, so the value is already in place while the designer
			// code and later setup run.
			mEnableBlockingMessageShow = true;
			mAppMessageBoxTag = string.Empty;
			// The toolbar loop below reads MainToolbarsManager.Toolbars, so it has to come after
			// InitializeComponent.
			InitializeComponent();
			SetComponent();
			RegisterApplicationComponents();
			// Persists only the form's position, passing the virtual screen bounds that span all
			// monitors.
			mPersistProps = new CyPersistFormProps(this, CyPersistFormProps.PersistType.PositionOnly, null, SystemInformation.VirtualScreen, true, "caadOne");

			mOpenedViewLists = new ArrayList();
			mOpenedDocumentLists = new ArrayList();
			mHPTabMenus = new ArrayList();
			mRuntimeMenus = new Hashtable();
			mOldToolbarStates = new Hashtable();
			mOldFormerActiveTools = new ArrayList();
			mApplicationMessageMonitor = new ApplicationMessageMonitor();
			mTrackChangesStatusMessage = new TrackChangesStatusMessage();
			mTrackChangesConfirmMessage = new TrackChangesConfirmMessage();

			// get property tool bar buttons and property datas
			foreach (Infragistics.Win.UltraWinToolbars.UltraToolbar act_tool_bar in MainToolbarsManager.Toolbars)
			{
				if (act_tool_bar.Key == cTOOLBARNAME_MAIN)  // MAIN Toolbar
				{
					this.mMainToolBar = act_tool_bar;
				}
				else if (act_tool_bar.Key == cTOOLBARNAME_WIZARD)  // WIZARD Toolbar
				{
					this.mWizardToolBar = act_tool_bar;
				}
				else if (act_tool_bar.Key == cTOOLBARNAME_VIEW_CONTROL)  // VIEW-CONTROL Toolbar
				{
					this.mViewControlToolBar = act_tool_bar;
					// The as casts yield null rather than throwing when the tool exists but has
					// another type.
					this.mCtlSnapObjectButton = ((act_tool_bar as UltraToolbarBase).Tools[cTOOLNAME_SNAP_OBJECT] as Infragistics.Win.UltraWinToolbars.StateButtonTool);
					this.mCtlSnapPopupTool = ((act_tool_bar as UltraToolbarBase).Tools[cTOOLNAME_SNAP_POPUP_MENU] as Infragistics.Win.UltraWinToolbars.PopupMenuTool);
				}
				else if (act_tool_bar.Key == cTOOLBARNAME_APP_VIEW_CONTROL)  // APP-VIEW-CONTROL Toolbar
				{
					this.mApplViewControlToolBar = act_tool_bar;
				}
				else if (act_tool_bar.Key == cTOOLBARNAME_PROPERTY)  // PROPERTY Toolbar
				{
					this.mPropToolBar = act_tool_bar;
					// Disables each property tool up to and including the combo box; the break
					// ends the loop there, so tools placed after the combo box keep their enabled
					// state.
					foreach (ToolBase tool in (act_tool_bar as UltraToolbarBase).Tools)
					{
						tool.SharedProps.Enabled = false;

						if (tool.Key == cTOOLNAME_PROP_COMBOBOX)
						{
							this.mPropComboBox = tool as Infragistics.Win.UltraWinToolbars.ComboBoxTool;

							// If the tool under the combo box key is not a ComboBoxTool, the loop
							// stops with mPropComboBox null.
							if (this.mPropComboBox == null)
							{
								break;
							}

							// Gives the combo box an empty value list to be filled later.
							this.mPropComboBox.ValueList = new ValueList();
							break;
						}
					}
				}
				else if (act_tool_bar.Key == cTOOLBARNAME_RULE_MARKER)  // RULE MARKER Toolbar
				{
					this.mRuleMarkerToolBar = act_tool_bar;
				}
				else if (act_tool_bar.Key == cTOOLBARNAME_INSIDE_FITTING)  // INSIDE FITTING Toolbar
				{
					this.mInsideFittingToolBar = act_tool_bar;
				}
				else if (act_tool_bar.Key == cTOOLBARNAME_SCHEMA_OPERATION)  // SCHEMA OPERATION Toolbar
				{
					this.mSchemaOperationsToolBar = act_tool_bar;
					this.mViewsPopupMenu = ((act_tool_bar as UltraToolbarBase).Tools[cTOOLNAME_SCHEMA_OPERATION_POPUP_MENU] as Infragistics.Win.UltraWinToolbars.PopupMenuTool);
				}
				else if (act_tool_bar.Key == cTOOLBARNAME_DIMENSION)  // DIMENSION Toolbar
				{
					this.mDimensionToolBar = act_tool_bar;
				}
			}

			// Runs only after all toolbar fields are assigned, since it works on the runtime menu
			// state.
			setMenuRuntimeStates();
		}

		/// <summary>
		/// Shows the language selection dialog, stores the selected language in the registry
		/// and returns its name; otherwise the given language is returned.
		/// </summary>
		private static string ChooseLanguage(string data)
		{
			try
			{
				// On OK with a selection, writes the culture name and the "chosen" flag; in every
				// other case, including any exception, the incoming name is returned unchanged.
				ChoseLanguageDlg cLD = new ChoseLanguageDlg();
				if (cLD.ShowDialog() == DialogResult.OK)
				{
					if (cLD.SelectedLanguage != null)
					{
						RegistryAccess.SetStringRegistryValue(cREG_VALUE_LANGUAGE, cLD.SelectedLanguage.Name);
						// Writing "true" here keeps Main from showing the dialog again at later
						// starts; "false" makes it reappear.
						if (cLD.HasChosenOnce)
						{
							RegistryAccess.SetStringRegistryValue(cREG_VALUE_LANGUAGE_CHOSEN, "true");
						}
						else
						{
							RegistryAccess.SetStringRegistryValue(cREG_VALUE_LANGUAGE_CHOSEN, "false");
						}

						return cLD.SelectedLanguage.Name;
					}
				}
				return data;
			}
			catch
			{
				return data;
			}
		}

		#endregion Construction/destruction

		#region Main

		/// <summary>
		/// The Entry Point.
		/// </summary>
		[STAThread]
		public static void Main(string[] args)
		{
			try
			{
				// cleanup (some of the) temporary files from the last run, if it crashed
				string tmpFile = RegistryAccess.GetStringRegistryValue(RegistryAccess.cREG_VALUE_TMPFILES, string.Empty);
				if (!string.IsNullOrEmpty(tmpFile))
				{
					string[] tmpFiles = tmpFile.Split(';');
					foreach (string afile in tmpFiles)
					{
						File.Delete(afile);
					}
					RegistryAccess.RemoveRegistryKey(RegistryAccess.cREG_VALUE_TMPFILES);
				}

				// "see http://msdn.microsoft.com/en-us/library/system.threading.thread.trysetapartmentstate.aspx"
				bool fromWithinVS = Thread.CurrentThread.GetApartmentState() == ApartmentState.STA || Thread.CurrentThread.TrySetApartmentState(ApartmentState.STA); // Mono throws on a started thread even for its own state

				// application exceptions
				Application.ThreadException += new ThreadExceptionEventHandler(OnTrappedApplicationThreadException);

				// preload the config files
				GlobalConfig.PreReadExeConfigFile();

				// restore the recent language
				string recentLanguage = Thread.CurrentThread.CurrentUICulture.Name;
				recentLanguage = RegistryAccess.GetStringRegistryValue(cREG_VALUE_LANGUAGE, recentLanguage);

				// Prüfung auf Sprachanpassung (wenn gewünscht)
				if (RegistryAccess.GetStringRegistryValue(cREG_VALUE_LANGUAGE_CHOSEN, "false") == "false")
				{
					recentLanguage = ChooseLanguage(recentLanguage);
				}

				// An empty name is skipped so no CultureInfo is built from it; the culture is set
				// before the splash screen and later initialization, so those run under the chosen
				// culture.
				if (!string.IsNullOrEmpty(recentLanguage))
				{
					Thread.CurrentThread.CurrentCulture = new CultureInfo(recentLanguage);
					Thread.CurrentThread.CurrentUICulture = new CultureInfo(recentLanguage);
				}
				VersionResources.Initialize();
				SplashScreen.ShowSplashScreen();

				IOManager.Initialize();

				// read the config files
				GlobalConfig.ReadExeConfigFile();

				// Application runtime initialization
				Core.Application.Initialize();

				// Register the UI-synchronization message once
				mUISyncronizationFromClient = User32Api.RegisterWindowMessage(ApplicationMessageMonitor.cMESSAGE_NAME_UI_SYNC);

				// collect all available plugins
				Core.Application.CollectPlugIns();

				// Register all core base object types.
				Core.Application.RegisterCoreBaseObjectTypes();

				// Register all core base object properties.
				Core.Application.RegisterCoreBaseProperties();

				// Startup initialize the scene-manager
				SceneManager.StartupInitialize();
			}
			catch (Exception exc)
			{
				Logging.Log(null, "Caught exception while startup initialization, delegating on caadOne level...", exc, LoggingType.Error);

				// extract the inner exception.
				string errorMessage;
				// Picks the message shown to the user: a BaseUserException supplies its localized
				// text, other exceptions a generic resource string, and a FileNotFoundException
				// overrides both with its message and file name.
				BaseUserException ue = exc as BaseUserException;
				if (ue != null)
				{
					errorMessage = ue.LocalizedUserMessage;
				}
				else
				{
					errorMessage = ResourceHelper.GetString("Error_Application_Init");
				}

				FileNotFoundException fnf = exc as FileNotFoundException;
				if (fnf != null)
				{
					errorMessage = fnf.Message + " File: " + fnf.FileName;
				}

				// Inform the user.
				DialogResult dr = MessageBox.Show(errorMessage,
												   ResourceHelper.GetString("Error"),
												   MessageBoxButtons.OK,
												   MessageBoxIcon.Error);

				// application termination
				Application.Exit();
				return;
			}

			// The DDE scope is disposed after Application.Run returns or throws, once the finally
			// block has finalized the plug-ins.
			using (DDECommInitialize ddeManager = new DDECommInitialize(true))
			{
				try
				{
					MDIParent mainApplication = new MDIParent();

					// PostInitialize runs on the constructed form before the message loop starts.
					mainApplication.PostInitialize();

					Application.Run(mainApplication);
				}
				catch (Exception exc)  // Error handling before termination
				{
					#region Error handling before termination

					// preserve as much information as possible
					Logging.Log(null, exc.Message + exc.StackTrace, LoggingType.Error);
					Logging.Log(null, "Application: Unexpected exception, preserve document data...caadOne gets shut down.", "check time-stamp in granite log file for details", LoggingType.Fatal);

					// The form is not shown again; after the save and the message box, Main ends
					// through the finally block.
					ExceptionHandlingEmergencySaveDataAndShowAssemblies(exc);

					#endregion Error handling before termination
				}
				finally
				{
					// finalize the plug-ins
					Core.Application.FinalizePlugIns();
				}
			}
		}

		/// <summary>
		/// Handles an unexpected exception, which occured while a caadOne error.
		///
		/// Performs a emergency save of all documents and shows a message.
		/// </summary>
		private static void ExceptionHandlingEmergencySaveDataAndShowAssemblies(Exception exc)
		{
			// Emergency save of all documents
			IDocumentManager docManager = Core.Application.DocManager;
			// With no document manager nothing is saved and no message is shown.
			if (docManager != null)
			{
				List<string> savedDocuments = docManager.EmergencySaveAllDocuments();

				string savedMessages = null;
				// Only non-empty messages are joined, each followed by a newline; if none remain,
				// savedMessages stays null and the saved-files section is left out.
				foreach (string message in savedDocuments)
				{
					if (!String.IsNullOrEmpty(message))
						savedMessages = savedMessages + message + Environment.NewLine;
				}

				// Inform the user.
				string messageTitle = ResourceHelper.GetString("MsgTitle_Emergency_BugReport");
				string messageText = ResourceHelper.GetString("MsgTitle_Emergency_BugReport");
				messageText += Environment.NewLine;
				if (!String.IsNullOrEmpty(savedMessages))
				{
					messageText += ResourceHelper.GetString("MsgText_Emergency_SavedFiles");
					messageText += savedMessages;
				}

				messageText += Environment.NewLine + ResourceHelper.GetString("MsgText_Emergency_SendBugReportRequest");
				MessageBox.Show(messageText, messageTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		#endregion Main

		/// <summary>
		/// Loads the application style library, if it exists.
		/// </summary>
		private void SetComponent()
		{
			try
			{
				string loadData = "";
				// Loads the style library only when the file exists; any error from the check or
				// the load is swallowed so the form still starts.
				if (File.Exists(loadData))
				{
					StyleManager.Load(loadData);
				}
			}
			catch (Exception)
			{
				// even we fail, we still can continue
			}
		}

		#region Resource cleanup

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Managed components are released only on an explicit Dispose, not from a finalizer.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion Resource cleanup

		#region WndProc overrides

		protected override void WndProc(ref Message m)
		{
			// The previous value is kept so a nested call restores it instead of clearing it; a
			// flag set by an outer WM_CLOSE stays set during any message handled inside it.
			bool wasInsideWndProc = mInsideWndProc;
			try
			{
				mInsideWndProc = wasInsideWndProc || m.Msg == 0x0010;
				// The base handler runs first, so the display and synchronization handling below
				// happens after normal processing of the same message.
				base.WndProc(ref m);
				switch (m.Msg)
				{
					case 0x7E: // WM_DISPLAYCHANGE, a message is sent to all windows when the display resoultion has changed
						SystemConfig.OnDisplayChanged(this);
						break;

					case 0x031E: // WM_DWMCOMPOSITIONCHANGED, a message is sent to all windows when the Desktop Window Manager (DWM) composition has changed.
						SystemConfig.OnDwmCompositionChanged();
						break;
				}

				// A registered message is compared separately because its id is only known at
				// runtime and cannot be a case label.
				if (m.Msg == mUISyncronizationFromClient)
				{
					if (m.WParam.ToInt32() == (int)(ApplicationMessageMonitor.UISynchronizeMessageType.PlaceObject))
					{
						IView activeView = Core.Application.ActiveView;

						// only with an active view holding a document and an active foil
						if (activeView != null
							&& activeView.Document != null
							&& activeView.ActiveFoil != null)
						{
							// A missing transfer file ends handling silently, before any tool on
							// the stack is aborted.
							if (!File.Exists(mEditedDocumentAuxFilename))
							{
								return;
							}

							try
							{
								// abort all tools
								activeView.Document.ToolStack.AbortAllTools();

								// Default tool type; it stays in use unless an info chunk in the
								// transfer file names a known object type.
								Type toolType = typeof(ToolPlaceObject);	// default tool type

								ISceneNode aeiSceneNode = SceneManager.LoadSceneNode(mEditedDocumentAuxFilename);
								if (null == aeiSceneNode)
								{
									throw new BaseInvalidOperationException(
										string.Format("Failed accessing the transfer file '{0}'.",
													  mEditedDocumentAuxFilename));
								}

								// If several info chunks exist, the last one decoded decides the
								// tool type.
								foreach (FileChunk chunk in aeiSceneNode.NonVisualChunks)
								{
									// Search only in non-visual chunks:

									if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_INFO)
									{
										CygFileInfo cygInfo = CygFile.DecodeInfoChunk(chunk);
										if (null != cygInfo)
										{
											// An object type that matches no case leaves the
											// category Unspecified, and the specialized tool for
											// that category is looked up. For example, a Mesh maps
											// to the Schrauben category and its registered tool
											// type.
											IFileTypeCategory argumentCat = FileTypeCategory.Unspecified;
											switch (cygInfo.ObjectType)
											{
												case CygObjectType.Mesh:
													argumentCat =
														IOManager.IOCategories[AECCategoryType.Schrauben];
													break;
												case CygObjectType.HE:
													argumentCat =
														IOManager.IOCategories[AECCategoryType.HandledesignSet];
													break;
												case CygObjectType.HI:
													argumentCat =
														IOManager.IOCategories[AECCategoryType.Blockaden];
													break;
											}
											toolType = ToolPlaceObject.SpecializedToolTypes[argumentCat];
										}
									}
								}

								// Create a tool associated with the document
								// if hitting the Ctrl key forward.
								if ((typeof (ToolPlaceObject) == toolType)
									|| ((Control.ModifierKeys & Keys.Control) != 0)
									)
								{
									Tool toolPlaceObject = new ToolPlaceObject(
										new BMeshObject(activeView.Document,
														mEditedDocumentAuxFilename),
										activeView.Document,
										activeView.ActiveFoil,
										ResourceHelper.GetString("Common_CommandSet"),
										Tool.ExclusiveMode.Exclusive);

									// Hand the tool to the tool-stack and decide after that, to finalize the tool or not...
									activeView.Document.ToolStack.Push(toolPlaceObject, true);
								}
								else
								{
									// Specialized tools are built through a constructor taking the
									// document and the foil; an IFileBasedTool then reads the
									// transfer file itself.
									Tool tool = Activator.CreateInstance(toolType, new object[] { activeView.Document, activeView.ActiveFoil }) as Tool;

									IFileBasedTool fileBasedTool = tool as IFileBasedTool;
									if (null != fileBasedTool)
									{
										fileBasedTool.Initialize(mEditedDocumentAuxFilename);
									}

									if (tool != null)
									{
										activeView.Document.ToolStack.Push(tool, true);
									}
								}

								// Toggling TopMost brings the main window to the front without
								// leaving it above other windows afterwards.
								TopMost = true;
								BringToFront();
								TopMost = false;
							}
							catch (Exception driverInteractionException)
							{
								// Errors are logged only; the message still counts as processed
								// and the method returns.
								Logging.Log(this, "Failed to interact with driver caadOne.", driverInteractionException.Message, LoggingType.Error);
							}

							// message was processed
							return;
						}
					}
				}
			}
			finally
			{
				// Restored in finally so the closing flag cannot stay set when the base handler or
				// the placement code throws.
				mInsideWndProc = wasInsideWndProc;
			}
		}

		#endregion WndProc overrides

		#region Status on MainWindow

		public string StatusText
		{
			get
			{
				return this.mInfoPanel.Text;
			}
			set
			{
				this.mInfoPanel.Text = value;
			}
		}

		public string StatusCoord
		{
			get
			{
				// Joins the three panels with tabs, so clearing the coordinates makes the getter
				// return two tabs.
				return string.Format("{0}\t{1}\t{2}", this.mNorthPanel.Text, this.mEastPanel.Text, this.mHeightPanel.Text);
			}
			set
			{
				if (string.IsNullOrEmpty(value))
				{
					this.mNorthPanel.Text = string.Empty;
					this.mEastPanel.Text = string.Empty;
					this.mHeightPanel.Text = string.Empty;
				}
				else
				{
					// Expects exactly three tab-separated parts: "12.5\t3.0\t0.0" puts 12.5 in
					// North, 3.0 in East and 0.0 in Height. Any other count puts the whole string
					// into the North panel and leaves East and Height unchanged.
					string[] coordinates = value.Split('\t');
					if (coordinates != null && 3 == coordinates.Length)
					{
						this.mNorthPanel.Text = coordinates[0];
						this.mEastPanel.Text = coordinates[1];
						this.mHeightPanel.Text = coordinates[2];
					}
					else
					{
						this.mNorthPanel.Text = value;
					}
				}
			}
		}

		#endregion Status on MainWindow

		#region IMDIParent Members

		public PrintDocument PrintDocument
		{
			get
			{
				return mPrintDocument;
			}
		}

		/// <summary>
		/// Reports whether a WM_CLOSE is being handled right now, taken from the WndProc flag.
		/// </summary>
		public bool IsApplicationClosing { get { return mInsideWndProc; } }

		public UltraToolbarsManager MDIToolBarManager
		{
			get
			{
				return MainToolbarsManager as UltraToolbarsManager;
			}
		}

		#endregion IMDIParent Members

		#region Internal accessors

		/// <summary>
		/// Read-only from outside; set to true in the constructor and not changed elsewhere in this
		/// class.
		/// </summary>
		internal bool EnableBlockingMessageShow
		{
			get
			{
				return mEnableBlockingMessageShow;
			}
		}

		internal UltraToolbarsManager ToolbarsManager
		{
			get
			{
				return MainToolbarsManager;
			}
		}

		#endregion Internal accessors
	}
}
