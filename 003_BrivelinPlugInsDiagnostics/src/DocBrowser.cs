/*
 * Shows every open document as a tree in a child window. Each document lists its buildings,
 * stories, foils and apartments from its environment, plus its views. When document information is
 * on, the tree also shows raw foils, base objects, property blobs, black-box chunks, and the
 * scene's materials, textures and scene nodes. RefreshContent reads only the three flag fields, so
 * ticking a box does nothing until Refresh copies the boxes into the fields. Each tree node keeps
 * its source object in Tag, and child keys extend the parent key with "{}" plus an id.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Collections;
using Brivelin.PrilaZo.IO;

namespace Brivelin.PlugIns.Diagnostics
{
	/// <summary>
	/// Diagnostics child window; the document tree is rebuilt from scratch on Load, on Refresh and
	/// after clearing properties.
	/// </summary>
	public class DocBrowser : Brivelin.CyGUI.Base.CyBaseChild
	{
		#region Data Members
		/// <summary>
		/// Gates the "Document Information" subtree under each document, the whole Materials root,
		/// and whether the two sub-option boxes are enabled.
		/// </summary>
		private bool m_showDocInformation = false;
		/// <summary>
		/// Only takes effect together with m_showDocInformation; it turns on the usage lookups for
		/// materials and textures and the material children of scene nodes.
		/// </summary>
		private bool m_showMaterialsInUse = false;
		/// <summary>
		/// Copied to and from its check box on Load and Refresh like the other two flags.
		/// </summary>
		private bool m_showMaterialBytes = false;
		private System.ComponentModel.Container components = null;
		private Infragistics.Win.UltraWinTree.UltraTree _trv;
		private Infragistics.Win.Misc.UltraGroupBox _ggbOptions;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor _cbShowMaterialBytes;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor _cbShowMaterialsInUse;
		private System.Windows.Forms.GroupBox _ggbActions;
		private System.Windows.Forms.Button _cbClearProperties;
		private System.Windows.Forms.Label _lbOptionsDescription;
		private System.Windows.Forms.CheckBox _cbShowDocInformation;
		private Infragistics.Win.Misc.UltraButton _btnRefresh;
		#endregion Data Members


		#region Constructor & Destructor


		/// <summary>
		/// Builds the window with a null MDI parent.
		/// </summary>
		public DocBrowser()
			: this( null )
		{
		}

		public DocBrowser( System.Windows.Forms.Form mdiParent )
			: base( mdiParent, true )
		{
			InitializeComponent();
		}
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion Constructor & Destructor


		#region Event Handlers


		/// <summary>
		/// Pushes the stored flags into the boxes, so the boxes start in the state of the last
		/// Refresh, then builds the tree the first time.
		/// </summary>
		private void DocBrowser_Load( object sender, System.EventArgs e )
		{
			_cbShowDocInformation.Checked = this.m_showDocInformation;
			_cbShowMaterialsInUse.Checked = this.m_showMaterialsInUse;
			_cbShowMaterialBytes.Checked = this.m_showMaterialBytes;

			// The sub-options are only enabled while document information is ticked, because
			// RefreshContent ignores them without it.
			_cbShowMaterialsInUse.Enabled = _cbShowDocInformation.Checked;
			_cbShowMaterialBytes.Enabled = _cbShowDocInformation.Checked;

			RefreshContent();
		}
		/// <summary>
		/// Commits the box states to the fields before rebuilding; this is the only place the
		/// fields change after construction.
		/// </summary>
		private void _btnRefresh_Click( object sender, System.EventArgs e )
		{
			this.m_showDocInformation = _cbShowDocInformation.Checked;
			this.m_showMaterialsInUse = _cbShowMaterialsInUse.Checked;
			this.m_showMaterialBytes = _cbShowMaterialBytes.Checked;

			RefreshContent();
		}
		/// <summary>
		/// Only toggles enabling; it leaves the sub-option checks as they are and does not rebuild
		/// the tree.
		/// </summary>
		private void _cbShowDocInformation_CheckedChanged( object sender, System.EventArgs e )
		{
			_cbShowMaterialsInUse.Enabled = _cbShowDocInformation.Checked;
			_cbShowMaterialBytes.Enabled = _cbShowDocInformation.Checked;
		}
		private void _cbClearProperties_Click( object sender, System.EventArgs e )
		{	// ------------------------------------------------------------------------------------
			// Works on the active document only; with none active, an error box is shown and
			// nothing is changed.
			Document doc = CyCore.Application.ActiveDocument;
			if( doc == null )
			{
				System.Windows.Forms.DialogResult res = MessageBox.Show( 
					"Please activate a document before clearing its properties", 
					"Diagnostics", MessageBoxButtons.OK, MessageBoxIcon.Error );
				return;
			}
			// ------------------------------------------------------------------------------------
			string strPrompt = String.Format( "Clearing properties may break existing content on Document '{0}'.{1}Do you want to proceed?", 
				doc.DocumentName, System.Environment.NewLine );

			// Any answer other than OK leaves the document untouched.
			if( MessageBox.Show( strPrompt, 
				"Diagnostics", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation ) != DialogResult.OK )
				return;
			// ------------------------------------------------------------------------------------
			foreach( BFoil foil in doc.DocumentGroup.BaseObjectList )
			{
				// Empties the property black box of every base object in each foil of the document
				// group, then the foil's own black box; lists that are null are skipped.
				foreach( BaseObject m in foil.BaseObjectList )
				{
					ArrayList bb =  m.Properties.PropertiesBlackBox;
					if( null != bb )
					{
						bb.Clear();
					}
				}

				FileChunkList fcBB = foil.ObjectBlackBox;
				if( null != fcBB )
				{
					fcBB.Clear();
				}
			}
			// ------------------------------------------------------------------------------------
			ArrayList bba = doc.DataObjects.DataBlackBox;
			// The document-level data black box is cleared last, and the tree is then rebuilt so
			// the shown counts reflect the emptied lists.
			if( null != bba )
			{
				bba.Clear();
			}
			// ------------------------------------------------------------------------------------
			RefreshContent();
		}

		#endregion Event Handlers

		#region Utility Methods


		/// <summary>
		/// Rebuilds the whole tree in one pass: documents first, each followed by its environment,
		/// views and optional information, then, if enabled, a single Materials root shared by all
		/// documents.
		/// </summary>
		private void RefreshContent()
		{
			// The wait cursor is reset in the finally block, so an exception in the build still
			// restores the default cursor.
			this.Cursor = Cursors.WaitCursor;
			try
			{
				_trv.Nodes.Clear();
				// --------------------------------------------------------------
				// List Documents
				foreach( Document doc in CyCore.Application.DocList )
				{
					// ----------------------------------------------------------
					// Documents
					UltraTreeNode ntDoc = _trv.Nodes.Add( doc.DocumentGuid.ToString(), doc.DocumentName );
					// ----------------------------------------------------------
					ntDoc.Tag = doc;
					// ----------------------------------------------------------
					BEnvironment env = AECManager.GetEnvironment( doc );
					// A document without an environment gets no building nodes, but still gets its
					// views and optional information.
					if( null != env )
					{
						foreach( BBuilding bu in env.Buildings )
						{
							// Keys chain from the parent; for a document key "D" a building key is
							// "D{}" followed by the building GUID, and its story keys append
							// another "{}" and GUID.
							UltraTreeNode ntBu = ntDoc.Nodes.Add( ntDoc.Key + "{}" + bu.ObjectGuid, bu.Props.ObjectName );
							ntBu.Tag = bu;
							foreach( BStory sy in bu.Stories )
							{
								UltraTreeNode ntSy = ntBu.Nodes.Add( ntBu.Key + "{}" + sy.ObjectGuid, sy.Props.ObjectName );
								ntSy.Tag = sy;
								foreach( BFoil fl in sy.Foils.BaseObjectList )
								{
									UltraTreeNode ntFl = ntSy.Nodes.Add( ntSy.Key + "{}" + fl.ObjectGuid, fl.Name );
									ntFl.Tag = fl;
								}
							}
							// Apartments are added under the building after all of its stories.
							foreach( BApartment ap in bu.Apartments )
							{
								UltraTreeNode ntAp = ntBu.Nodes.Add( ntBu.Key + "{}" + ap.ObjectGuid, ap.Props.ObjectName );
								ntAp.Tag = ap;
							}
						}
					}
					// ----------------------------------------------------------
					// Views
					UltraTreeNode ntViews = ntDoc.Nodes.Add( ntDoc.Key + "{}views", ResourceHelper.GetString( "Views" ) );
					ntViews.Tag = doc.Views;
					foreach( IView view in doc.Views )
					{
						// Label is "name: runtime type name", e.g. "Plan: SomeViewType".
						string str = String.Format( "{0}: {1}", view.ViewName, view.GetType().Name );
						UltraTreeNode ntVw = ntViews.Nodes.Add( ntViews.Key + "{}" + view.ViewGuid, str );
						ntVw.Tag = view;
					}
					// ----------------------------------------------------------
					// Document information
					if( this.m_showDocInformation )
					{
						UltraTreeNode ntDocInfo = ntDoc.Nodes.Add( ntDoc.Key + "{}docInfo", ResourceHelper.GetString( "Document Information" ) );
						ntDocInfo.Tag = doc.DocumentGroup;
						foreach( BFoil foil in doc.DocumentGroup.BaseObjectList )
						{
							string str = String.Format( "{0}: {1}", foil.NameExtended, foil.GetType().Name );
							UltraTreeNode ntFoil = ntDocInfo.Nodes.Add( ntDocInfo.Key + "{}" + foil.ObjectGuid, str );
							// Non-selectable foils are drawn light grey and selectable ones black.
							if( foil.IsSelectable )
							{
								ntFoil.Override.NodeAppearance.ForeColor = Color.Black;
							}
							else
							{
								ntFoil.Override.NodeAppearance.ForeColor = Color.LightGray;
							}
							ntFoil.Tag = foil;
							// --------------------------------------------------
							// List objects in the foil
							UltraTreeNode ntBaseObjects = ntFoil.Nodes.Add( ntFoil.Key + "{}baseObjects", 
								String.Format( "BaseObjects [{0}]", foil.BaseObjectList.Count ) );
							ntBaseObjects.Tag = foil.BaseObjectList;
							foreach( BaseObject bo in foil.BaseObjectList )
							{
								str = String.Format( "{0}: {1}", bo.GetType().Name, bo.ObjectGuid );
								UltraTreeNode ntObject = ntBaseObjects.Nodes.Add( ntBaseObjects.Key + "{}" + bo.ObjectGuid, str );
								// Objects currently selected in the document are drawn red.
								if( bo.IsSelected )
								{
									ntObject.Override.NodeAppearance.ForeColor = Color.Red;
								}
								else
								{
									ntObject.Override.NodeAppearance.ForeColor = Color.Black;
								}
								ntObject.Tag = bo;
								// ----------------------------------------------
								// List objects properties in named blackbox
								ArrayList bps = bo.Properties.PropertiesBlackBox;
								// An object whose property black box is null gets no Properties
								// node at all; an empty one shows "Properties [0]".
								if( null != bps )
								{
									UltraTreeNode ntPropertiesArray = ntObject.Nodes.Add( ntObject.Key + "{}propertiesArray", 
										String.Format( "Properties [{0}]", bps.Count ) );
									ntPropertiesArray.Tag = bps;
									// Blobs have no id of their own, so their position is used in
									// the key; the third blob's key ends in "{}prop2".
									int n = 0;
									foreach( byte[] prop in bps )
									{
										str = String.Format( "byte[{0}]", prop.Length );
										UltraTreeNode ntProp = ntPropertiesArray.Nodes.Add( ntPropertiesArray.Key + "{}prop" + n.ToString(), str );
										ntProp.Tag = prop;
										n++;
									}
								}
							}
							// --------------------------------------------------
							// List objects in the foil'blackbox
							FileChunkList bb = foil.ObjectBlackBox;
							if( null != bb )
							{
								UltraTreeNode ntBb = ntFoil.Nodes.Add( ntFoil.Key + "{}objectBlackBox", 
									String.Format( "BlackBox [{0}]", bb.Count ) );
								ntBb.Tag = bb;
								int n = 0;
								foreach( FileChunk chk in bb )
								{
									// Each chunk is read as a leading string key and then an Int32
									// length, and the chunk is closed before the next one is
									// opened; only these two values appear in the label.
									BinaryReader r = chk.OpenRead();
									string key = r.ReadString();
									int len = r.ReadInt32();
									chk.Close();
									str = String.Format( "key={0} len={1}", key, len );
									UltraTreeNode ntChk = ntBb.Nodes.Add( ntBb.Key + "{}chk" + n.ToString(), str );
									ntChk.Tag = chk;
									n++;
								}
							}
						}
					}
					// ----------------------------------------------------------
					if( doc == CyCore.Application.ActiveDocument )
					{
						// Only the active document's node starts expanded.
						ntDoc.Expanded = true;
					}
				}
				// --------------------------------------------------------------
				// List Materials
				if( this.m_showDocInformation )
				{
					UltraTreeNode ntMats = _trv.Nodes.Add( "Materials", "Materials" );
					ntMats.Tag = null;

					UltraTreeNode ntLib = ntMats.Nodes.Add( "ntmatsLibrary", "Internal Materials" );
					// Materials come from the scene manager, not from a document, so they are
					// listed once, whatever the number of documents.
					IMaterialList matList = SceneManager.GetMaterials( false );
					ntLib.Tag = matList;

					MaterialUsageInfoCollection usageInfos = null;
					if( this.m_showDocInformation && this.m_showMaterialsInUse )
					{
						// FindUsers fills the collection before the per-material lookups below
						// index it by GUID.
						usageInfos = new MaterialUsageInfoCollection( matList );
						usageInfos.FindUsers();
					}

					foreach( IMaterial mat in matList )
					{
						UltraTreeNode ntMat = ntLib.Nodes.Add( mat.GUID.ToString(), MaterialInfo( mat ) );
						ntMat.Tag = mat;
						if( null != usageInfos )
						{
							// A material with no usage entry gets no children and keeps the
							// default colour.
							MaterialUsageInfo usageInfo = usageInfos[ mat.GUID ];
							if( null != usageInfo )
							{
								int iChild = 0;
								foreach( MaterialUsageInfoEntry uEntry in usageInfo.Users )
								{
									string strUserName;
									// A user is shown by its base object when it has one (green);
									// otherwise it is shown by its properties object, grey if
									// DefaultBasePropertiess is set and blue otherwise.
									if( null != uEntry.UsingBaseObject )
									{
										strUserName = String.Format( "{0}: {1}", uEntry.UsingBaseObject.GetType().Name, uEntry.UsingBaseObject.ObjectGuid );
									}
									else
									{
										strUserName = String.Format( "{0}: {1}", uEntry.UsingBaseProperties.GetType().Name, uEntry.UsingBaseProperties.ObjectName );
									}
									// Users have no shared id, so their running index keys them;
									// the first user's key is the material GUID plus "{}0".
									UltraTreeNode n = ntMat.Nodes.Add( ntMat.Key + "{}" + iChild.ToString(), strUserName );
									if( null != uEntry.UsingBaseObject )
									{
										n.Override.NodeAppearance.ForeColor = Color.Green;
									}
									else
									{
										if( uEntry.DefaultBasePropertiess )
										{
											n.Override.NodeAppearance.ForeColor = Color.Gray;
										}
										else
										{
											n.Override.NodeAppearance.ForeColor = Color.Blue;
										}
									}
									n.Tag = uEntry;
									iChild++;
								}
								// A material whose usage entry lists zero users is drawn red.
								if( 0 == usageInfo.Users.Count )
								{
									ntMat.Override.NodeAppearance.ForeColor = Color.Red;
								}
							}
						}
					}

					UltraTreeNode ntTexs = ntMats.Nodes.Add( "ntTexs", "Textures" );
					ITextureList texList = SceneManager.GetTextures();
					ntTexs.Tag = texList;

					TextureUsageInfoCollection texUsageInfos = null;
					if( this.m_showDocInformation && this.m_showMaterialsInUse )
					{
						texUsageInfos = new TextureUsageInfoCollection( texList );
						texUsageInfos.FindUsers();
					}

					foreach( ITexture tex in texList )
					{
						string str = String.Format( "{0}: {1}", tex.Name, tex.GUID );
						UltraTreeNode ntTex;
						try
						{
							ntTex = ntTexs.Nodes.Add( tex.GUID.ToString(), str );
							ntTex.Tag = tex;
							if( null != texUsageInfos )
							{
								TextureUsageInfo texUsageInfo = texUsageInfos[ tex.GUID ];
								if( null == texUsageInfo )
								{
									// A texture without a usage entry keeps its node but gets no
									// children or colouring.
									continue;
								}
								int iChild = 0;
								foreach( IMaterial m in texUsageInfo.Users )
								{
									UltraTreeNode n = ntTex.Nodes.Add( ntTex.Key + "{}" + iChild.ToString(), MaterialInfo( m ) );
									n.Tag = m;
									iChild++;
								}
								// A texture with a usage entry but no material users is drawn red.
								if( 0 == texUsageInfo.Users.Count )
								{
									ntTex.Override.NodeAppearance.ForeColor = Color.Red;
								}
							}
						}
						catch
						{
						}
					}

					UltraTreeNode ntSceneNodes = ntMats.Nodes.Add( "ntSceneNodes", "Scene Nodes" );
					ISceneNodeList sceneNodeList = SceneManager.GetSceneNodes( false );
					ntSceneNodes.Tag = sceneNodeList;

					// Sub-folder for scene nodes marked internal; other root nodes go directly
					// under "Scene Nodes".
					UltraTreeNode ntInt = ntSceneNodes.Nodes.Add( "ntInt", "Internal Scene Nodes" );

					foreach( ISceneNode sceneNode in sceneNodeList )
					{
						// Only parentless nodes start a branch here; their descendants are added
						// by AddSceneNode's recursion.
						if( null == sceneNode.Parent )
						{
							string strObjectName = sceneNode.Name;
							if( string.IsNullOrEmpty( strObjectName ) )
							{
								strObjectName = "(noname)";
							}
							// Searches the documents in list order for a base object with the
							// scene node's GUID; the first hit decorates the label, e.g. "Roof
							// <TypeName> in Document 'Plan'", and ends the search.
							foreach( Document doc in CyCore.Application.DocList )
							{
								BaseObject bo = (BaseObject) doc.FindBaseObjectByGuid( sceneNode.GUID );
								if( null != bo )
								{
									strObjectName = String.Format( "{0} <{1}> in Document '{2}'", strObjectName, bo.GetType().Name, doc.DocumentName );
									break;
								}
							}

							AddSceneNode( sceneNode, sceneNode.IsInternal ? ntInt : ntSceneNodes, strObjectName );
						}
					}
				}
			}
			finally
			{
				this.Cursor = Cursors.Default;
			}
			// ----------------------------------------------------------------
		}


		/// <summary>
		/// Adds one scene node and then, depth first, all of its children; keys are fresh random
		/// GUIDs rather than the parent-key chain used elsewhere.
		/// </summary>
		private void AddSceneNode( ISceneNode sn, UltraTreeNode nt, string title )
		{
			string str = String.Format( "{0} - {1} [{2}]", title, sn.GUID, sn.GetType().Name );
			UltraTreeNode ntSn = nt.Nodes.Add( Guid.NewGuid().ToString(), str );
			ntSn.Tag = sn;
			// The material child, drawn green, appears only when both the document-information and
			// materials-in-use flags are set.
			if( null != sn.Material )
			{
				if( m_showDocInformation && this.m_showMaterialsInUse )
				{
					UltraTreeNode ntMat = ntSn.Nodes.Add( Guid.NewGuid().ToString(), "*Material: " + MaterialInfo( sn.Material ) );
					ntMat.Tag = sn.Material;
					ntMat.Override.NodeAppearance.ForeColor = Color.Green;
				}
			}

			// Null children are skipped, and children are titled by their own name without the
			// document lookup their roots get.
			for( int i = 0; i < sn.ChildCount; i++ )
			{
				ISceneNode sx = sn.GetChild(i);
				if( null != sx )
				{
					AddSceneNode( sx, ntSn, sx.Name );
				}
			}
		}


		/// <summary>
		/// Builds a one-line material label; an unnamed material without textures gives "(No Name)
		/// {GUID=…, BaseTexture=(NoTexture), BumpMap=(NoTexture)}".
		/// </summary>
		static private string MaterialInfo( IMaterial mat )
		{
			StringBuilder sb = new StringBuilder( mat.Name.Length == 0 ? "(No Name)" : mat.Name );
			sb.Append( " {GUID=" );
			sb.Append( mat.GUID.ToString() );
			sb.Append( ", BaseTexture=" );
			if( mat.HasTexture )
			{
				sb.Append( mat.BaseTexture.Name );
			}
			else
			{
				sb.Append( "(NoTexture)" );
			}
			sb.Append( ", BumpMap=" );
			// The BumpMap part reports the normal map's name.
			if( mat.HasNormalMap )
			{
				sb.Append( mat.NormalMap.Name );
			}
			else
			{
				sb.Append( "(NoTexture)" );
			}
			sb.Append( "}" );
			return sb.ToString();
		}


		#endregion Utility methods

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( DocBrowser ) );
			_trv = new Infragistics.Win.UltraWinTree.UltraTree();
			_btnRefresh = new Infragistics.Win.Misc.UltraButton();
			_ggbOptions = new Infragistics.Win.Misc.UltraGroupBox();
			_lbOptionsDescription = new System.Windows.Forms.Label();
			_cbShowDocInformation = new System.Windows.Forms.CheckBox();
			_cbShowMaterialBytes = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			_cbShowMaterialsInUse = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			_ggbActions = new System.Windows.Forms.GroupBox();
			_cbClearProperties = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(_trv)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(_ggbOptions)).BeginInit();
			_ggbOptions.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(_cbShowMaterialBytes)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(_cbShowMaterialsInUse)).BeginInit();
			_ggbActions.SuspendLayout();
			this.SuspendLayout();
			// 
			// _trv
			// 
			resources.ApplyResources( _trv, "_trv" );
			_trv.Name = "_trv";
			// 
			// _btnRefresh
			// 
			resources.ApplyResources( _btnRefresh, "_btnRefresh" );
			_btnRefresh.Name = "_btnRefresh";
			_btnRefresh.Click += new System.EventHandler( this._btnRefresh_Click );
			// 
			// _ggbOptions
			// 
			resources.ApplyResources( _ggbOptions, "_ggbOptions" );
			_ggbOptions.Controls.Add( _lbOptionsDescription );
			_ggbOptions.Controls.Add( _cbShowDocInformation );
			_ggbOptions.Controls.Add( _cbShowMaterialBytes );
			_ggbOptions.Controls.Add( _cbShowMaterialsInUse );
			_ggbOptions.Name = "_ggbOptions";
			// 
			// _lbOptionsDescription
			// 
			resources.ApplyResources( _lbOptionsDescription, "_lbOptionsDescription" );
			_lbOptionsDescription.Name = "_lbOptionsDescription";
			// 
			// _cbShowDocInformation
			// 
			resources.ApplyResources( _cbShowDocInformation, "_cbShowDocInformation" );
			_cbShowDocInformation.Name = "_cbShowDocInformation";
			_cbShowDocInformation.UseVisualStyleBackColor = true;
			_cbShowDocInformation.CheckedChanged += new System.EventHandler( this._cbShowDocInformation_CheckedChanged );
			// 
			// _cbShowMaterialBytes
			// 
			resources.ApplyResources( _cbShowMaterialBytes, "_cbShowMaterialBytes" );
			_cbShowMaterialBytes.Name = "_cbShowMaterialBytes";
			// 
			// _cbShowMaterialsInUse
			// 
			resources.ApplyResources( _cbShowMaterialsInUse, "_cbShowMaterialsInUse" );
			_cbShowMaterialsInUse.Name = "_cbShowMaterialsInUse";
			// 
			// _ggbActions
			// 
			resources.ApplyResources( _ggbActions, "_ggbActions" );
			_ggbActions.Controls.Add( _cbClearProperties );
			_ggbActions.Name = "_ggbActions";
			_ggbActions.TabStop = false;
			// 
			// _cbClearProperties
			// 
			resources.ApplyResources( _cbClearProperties, "_cbClearProperties" );
			_cbClearProperties.Name = "_cbClearProperties";
			_cbClearProperties.UseVisualStyleBackColor = true;
			_cbClearProperties.Click += new System.EventHandler( this._cbClearProperties_Click );
			// 
			// DocBrowser
			// 
			resources.ApplyResources( this, "$this" );
			this.Controls.Add( _ggbActions );
			this.Controls.Add( _ggbOptions );
			this.Controls.Add( _btnRefresh );
			this.Controls.Add( _trv );
			this.Name = "DocBrowser";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler( this.DocBrowser_Load );
			((System.ComponentModel.ISupportInitialize)(_trv)).EndInit();
			((System.ComponentModel.ISupportInitialize)(_ggbOptions)).EndInit();
			_ggbOptions.ResumeLayout( false );
			_ggbOptions.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(_cbShowMaterialBytes)).EndInit();
			((System.ComponentModel.ISupportInitialize)(_cbShowMaterialsInUse)).EndInit();
			_ggbActions.ResumeLayout( false );
			this.ResumeLayout( false );
		}
		#endregion Component Designer generated code
	}
}
