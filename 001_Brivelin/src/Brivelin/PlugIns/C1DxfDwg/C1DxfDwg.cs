/*
 * Plugs drawing import into the host application. Initialize stores the host, adds a File import
 * entry and a Help entry, registers C1DxfDrawingSymbol as a base object type and makes several
 * toolbar items visible. The import handler opens ImportDlg2, recentres the returned geometry on
 * the origin and wraps it in a new C1DxfDrawingSymbol. ToolPlaceSymbol, pushed onto the active
 * document's tool stack, then handles placement of that symbol. Name, author, description and
 * version are fixed in the constructor, and exceptions in handlers are logged or ignored rather
 * than passed to the host.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;

using Brivelin.DalraVel;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Settings ;
using Brivelin.CyAEC;
using Brivelin.CyMath;
using Brivelin.PrilaZo.Win32;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

using Brivelin.PlugIns.C1DxfDwg.Resources;

namespace Brivelin.Plugins.C1DxfDwg
{
	public class C1DxfDwg : IPlugIn
	{
		#region Fields
		private String strAuthor ;
		private String strDescription ;
		private String strCopyRight ;

		private IPlugInHost plugInHost ;

		private String strName ;
		private String strToday ;

		private const String comPlugInName = "DxfDwg";
		#endregion

		#region Constructors
		/// <summary>
		/// Standard constructor.
		/// </summary>
		public C1DxfDwg()
		{ 
			strName = "C1DXFDWG";
			strDescription = ResourceHelper.GetString( "strDescription" );
			strAuthor = "Brivelin" ;
			// The Version property returns this value, which is the host application's product
			// version.
			strCopyRight = System.Windows.Forms.Application.ProductVersion;

			plugInHost = null;

			DateTime currentDateTime = new DateTime();
			currentDateTime = DateTime.Now ;

			// The day, month and year at construction are joined by hyphens with no zero padding.
			strToday = currentDateTime.Day.ToString() + "-" + currentDateTime.Month.ToString() + "-" + currentDateTime.Year.ToString() ;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Readonly : Plugin description
		/// </summary>
		public String Description
		{
			get{ return strDescription ; }
		}
		/// <summary>
		/// Readonly : Plugin author
		/// </summary>
		public String Author
		{
			get{ return strAuthor ; }
		}
		/// <summary>
		/// Readonly : Plugin name
		/// </summary>
		public String Name
		{
			get{ return strName ; }
		}
		/// <summary>
		/// Readonly : Date today
		/// </summary>
		public String SToday
		{
			get{ return strToday ; }
		}
		/// <summary>
		/// Readonly : Plugin version
		/// </summary>
		public String Version
		{
			get{ return strCopyRight ; }
		}
		#endregion

		#region IPlugIn implementation

		/// <summary>
		/// Called by the host once the plugin has been loaded.
		/// </summary>
		/// <param name="plugInHost"></param>
		public void Initialize(IPlugInHost plugInHost)
		{
			//// Save pointer to application object
			this.plugInHost = plugInHost ;

			///File import
			MenuEntryEventHandler evtHnadlerDXFDWG_imp = new MenuEntryEventHandler( OnImport_DxfDwg_Click );

			// The entry sits in the File menu's import submenu and calls OnImport_DxfDwg_Click
			// when chosen.
			PlugInMenuEntry miImportCFloor = new PlugInMenuEntry ( this, ResourceHelper.GetString( "strMenuDxfImport" ), MenuCategories.File, SubMenuCategories.FileImport, evtHnadlerDXFDWG_imp );
			this.plugInHost.MenuAddEntry( miImportCFloor ) ;

			///Help
			PlugInMenuEntry miHelpShow = new PlugInMenuEntry( this, ResourceHelper.GetString( "strHelpDXDDWG" ), MenuCategories.Help, SubMenuCategories.PlugInHelp, new MenuEntryEventHandler( OnHelpShow_Click ) ) ; 
			plugInHost.MenuAddEntry ( miHelpShow ) ;

			//register the Symbol as a BaseObject derived class...	
			plugInHost.RegisterBaseObjectType( ResourceHelper.GetString( "strDXFSymbols" ), typeof( C1DxfDrawingSymbol ), ResourceHelper.GetString( "strDXFSymbol" ) );

			// Toolbar settings are changed last, after all registrations, and a failure there is
			// only logged.
			AdjustToolBarSettings();
		}

		private void AdjustToolBarSettings()
		{
			try
			{
				ToolBarSettings.StandardBar.snap = eToolBarSetting.visible ;
				ToolBarSettings.StandardBar.showLineWidth = eToolBarSetting.visible ;
				ToolBarSettings.StandardBar.showGuides = eToolBarSetting.visible ;

				ToolBarSettings.WindowsBar.new2DView = eToolBarSetting.visible ;
				ToolBarSettings.WindowsBar.tabbedMDI = eToolBarSetting.visible ;
				ToolBarSettings.WindowsBar.mdiLayoutCascade = eToolBarSetting.visible ;
				ToolBarSettings.WindowsBar.mdiLayoutHorizontalTile = eToolBarSetting.visible ;
				ToolBarSettings.WindowsBar.mdiLayoutVerticalTile = eToolBarSetting.visible ;
				ToolBarSettings.WindowsBar.savePicture = eToolBarSetting.visible ;

				ToolBarSettings.ModificationBar.modificationCategories = eToolBarSetting.visible ;
			}
			catch( Exception E )
			{
				Logging.Log( this, E.StackTrace, LoggingType.Error );
			}
		}
		
		public void Dispose()
		{
		}

		#endregion

		#region Menu - Help


		private void OnHelpShow_Click( IView activeView )
		{
			try
			{
				// Any failure to open the help file is swallowed, so the menu click never raises.
				Help.ShowHelp( Brivelin.CyCore.Application.MDIForm, ResourceHelper.GetString( "strHelpFile" ), HelpNavigator.TableOfContents);
			}
			catch
			{
			}
		}
		#endregion
		#region Menu - Dxf Imp
		public void OnImport_DxfDwg_Click( IView activeView )
		{
			try
			{
				// Views whose foil is not a BView2D are ignored without a message.
				if( activeView.ViewMap.ViewFoil is BView2D )
				{
					// When the license check passes and UserOtherInfoL equals 12, a message is
					// shown and the import stops before the dialog opens.
					if (SevLockHelper.IsLicensed("AAECLockNR", 14, Brivelin.CyCore.Application.Version.LicenceNumber))
					{
						if(SevLockHelper.UserOtherInfoL ==  12 )
						{
							DialogResult retVal = System.Windows.Forms.MessageBox.Show( ResourceHelper.GetString( "strIsNotInStandard" ) );
							return ;
						}
					}

					Forms.ImportDlg2 dlg = new Brivelin.Plugins.C1DxfDwg.Forms.ImportDlg2( activeView ) ;
					// A cancelled dialog is disposed and nothing is imported.
					if( dlg.ShowDialog( Brivelin.CyCore.Application.MDIWindow ) != DialogResult.OK ) 
					{
						dlg.Dispose();
						return;
					}

					// A null or empty object list ends the import without creating a symbol.
					if( dlg.V2dObjects != null )
					{
						if( dlg.V2dObjects.Count > 0 )
						{
							V2DBoundingBox bbox = dlg.V2dObjects.GetBoundingBox() ;
							// An empty box skips recentring, but the symbol is still created.
							if( !bbox.IsEmpty )
							{
								// The box centre is computed here. For example, min (10, 20) with
								// width 4 and height 6 gives (12, 23), and translating by (-12,
								// -23) moves that centre to the origin.
								double centreX = bbox.min.x + 0.5 * bbox.Width ;
								double centreY = bbox.min.y + 0.5 * bbox.Height ;

								Matrix4 m = Matrix4.Translation( -centreX, -centreY, 0 ) * Matrix4.RotationZ(0) ;

								dlg.V2dObjects.Transform( m ) ;
							}

							BSymbol symbol = null ;
							Document doc = Brivelin.CyCore.Application.ActiveDocument;
							BFoil foil = Brivelin.CyCore.Application.ActiveFoil ;
							// The symbol is built from the dialog's object list and file name, and
							// the active document and foil are read just before this.
							symbol = new C1DxfDrawingSymbol( doc, dlg.V2dObjects, dlg.Filname ) ;
							Tool tool = new ToolPlaceSymbol( symbol, doc, foil, symbol.GetTypeName(TypeNameCase.LowerCase), Tool.ExclusiveMode.Exclusive ) ;
							// The tool is pushed in exclusive mode, and the dialog is disposed
							// after the push.
							doc.ToolStack.Push( tool, true ) ;
						}
					}
					dlg.Dispose();
				}
			}
			catch( Exception E )
			{
				// Any exception in the import, including one from the dialog, is only logged with
				// its stack trace.
				Logging.Log( this, E.StackTrace, LoggingType.Error );
			}
		}
		#endregion
	}
}
