namespace A
{
	using System;
	using System.IO;
	using System.IO.Compression;
	using System.Reflection;
	using System.Security.Cryptography;
	using System.Threading;
	using System.Windows.Forms;

	using Brivelin.CyCore;
	using Brivelin.CyCore.Settings;
	using Brivelin.PrilaZo;
	using Infragistics.Win.UltraWinToolbars;

	using Application = Brivelin.CyCore.Application;

	internal class ToolBarSettingsApplier
	{

		public static ToolState GetToolState(ToolBase tool)
		{
			return toolStates.Get(tool);
		}
		private static ToolStates toolStates = new ToolStates();
		private static bool ApplySetting(ToolBase tool, eToolBarSetting setting)
		{
			try
			{
				// The requested setting is recorded before the tool is touched, so GetToolState
				// reports what was asked even if the update below fails.
				toolStates.Set(new ToolState(tool, setting));

				if (null != tool.SharedProps) /* check is necessary */
				{
					if (setting != eToolBarSetting.invisible)
					{
						tool.SharedProps.Visible = true;
						// Disable keeps the tool visible and only changes its cursor. Whatever
						// blocks the action is not done here.
						if (setting == eToolBarSetting.Disable)
						{
							tool.SharedProps.AppearancesSmall.Appearance.Cursor = Cursors.No;
						}
					}
					else
					{
						tool.SharedProps.Visible = false;
					}
				}

				return tool.SharedProps.Visible;
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Debug); ;
				return false;
			}
		}

		public static void AdjustSettings()
		{
			try
			{
				/* demo -> save as disabled/hide */
				if (Application.Version.IsDemo && !(Application.Version.IsDemoActive || Application.Version.IsViewer) || Application.Version.BaseModulIsExpired)
				{
					// Hide is not possible for SaveAs because, as noted, no dialog is allowed.
					// Save and SaveAll depend on SaveAs and are therefore locked together with it.
					ToolBarSettings.MainMenu.FileMenu.saveAs = eToolBarSetting.Disable; /* no dialog allowed so that eToolBarSetting.invisible does not work for SaveAs */
					ToolBarSettings.StandardBar.save = eToolBarSetting.Disable; /* save does not work without SaveAs */
					ToolBarSettings.StandardBar.saveAll = eToolBarSetting.Disable; /* saveAll does not work without SaveAs */

					ToolBarSettings.StandardBar.print = eToolBarSetting.Disable; /* printing via Cyphox which invokes save and therefore locks print in demo mode */

					ToolBarSettings.WindowsBar.savePicture = eToolBarSetting.Disable; /* no dialog allowed so that eToolBarSetting.invisible does not work for SavePicture */
				}
				if (!GlobalConfig.bToolbarsEnable)
				{
					return;
				}
				// Any value other than Show, Hide included, becomes Disable. These tools therefore
				// always remain visible.
				if (ToolBarSettings.WindowsBar.new2DView != eToolBarSetting.visible)
				{
					ToolBarSettings.WindowsBar.new2DView = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.WindowsBar.new3DView != eToolBarSetting.visible)
				{
					ToolBarSettings.WindowsBar.new3DView = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.WindowsBar.newSectionView != eToolBarSetting.visible)
				{
					ToolBarSettings.WindowsBar.newSectionView = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.WindowsBar.fullscreenWalkthrough != eToolBarSetting.visible)
				{
					ToolBarSettings.WindowsBar.fullscreenWalkthrough = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.WindowsBar.setPointOfView != eToolBarSetting.visible)
				{
					ToolBarSettings.WindowsBar.setPointOfView = eToolBarSetting.Disable;
				}

				if (ToolBarSettings.WindowsBar.perspectiveView != eToolBarSetting.visible)
				{
					ToolBarSettings.WindowsBar.perspectiveView = eToolBarSetting.Disable;
				}

				if (ToolBarSettings.View3DBar.viewOrtho != eToolBarSetting.visible)
				{
					ToolBarSettings.View3DBar.viewOrtho = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.View3DBar.replaceMaterial != eToolBarSetting.visible)
				{
					ToolBarSettings.View3DBar.replaceMaterial = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.View3DBar.replaceTexture != eToolBarSetting.visible)
				{
					ToolBarSettings.View3DBar.replaceTexture = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.View3DBar.editMaterial != eToolBarSetting.visible)
				{
					ToolBarSettings.View3DBar.editMaterial = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.View3DBar.raytrace != eToolBarSetting.visible)
				{
					ToolBarSettings.View3DBar.raytrace = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.View3DBar.walkthroughMode != eToolBarSetting.visible)
				{
					ToolBarSettings.View3DBar.walkthroughMode = eToolBarSetting.Disable;
				}

				if (ToolBarSettings.View3DBar.DisplayModeTool.dispHiddenLine != eToolBarSetting.visible)
				{
					ToolBarSettings.View3DBar.DisplayModeTool.dispHiddenLine = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.View3DBar.DisplayModeTool.dispInklined != eToolBarSetting.visible)
				{
					ToolBarSettings.View3DBar.DisplayModeTool.dispInklined = eToolBarSetting.Disable;
				}
				if (ToolBarSettings.View3DBar.DisplayModeTool.dispFullFeatured != eToolBarSetting.visible)
				{
					ToolBarSettings.View3DBar.DisplayModeTool.dispFullFeatured = eToolBarSetting.Disable;
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// This method only pushes the current ToolBarSettings values onto the tools. Any change
		/// made by AdjustSettings shows up only after that method has run.
		/// </summary>
		public static void ApplySettings(RootToolsCollection coll)
		{
			try
			{
				/* StandardBar */
				ApplySetting("standardbar:save", ToolBarSettings.StandardBar.save, coll); /* save */
				ApplySetting("standardbar:saveAll", ToolBarSettings.StandardBar.saveAll, coll); /* saveAll */
				ApplySetting("standardbar:print", ToolBarSettings.StandardBar.print, coll); /* print */
				ApplySetting("standardbar:grid", ToolBarSettings.StandardBar.grid, coll); /* grid */
				ApplySetting("standardbar:snap", ToolBarSettings.StandardBar.snap, coll); /* snap */
				ApplySetting("standardbar:showLineWidth", ToolBarSettings.StandardBar.showLineWidth, coll); /* showLineWidth */
				ApplySetting("standardbar:showGuides", ToolBarSettings.StandardBar.showGuides, coll); /* showGuides */
				ApplySetting("standardbar:showRoofDetails", ToolBarSettings.StandardBar.showRoofDetails, coll); /* showRoofDetails */

				/* WindowsBar */
				ApplySetting("windowsBar:new2DView", ToolBarSettings.WindowsBar.new2DView, coll); /* new2DView */
				ApplySetting("windowsBar:new3DView", ToolBarSettings.WindowsBar.new3DView, coll); /* new3DView */
				ApplySetting("windowsBar:newSectionView", ToolBarSettings.WindowsBar.newSectionView, coll); /* newSectionView */
				ApplySetting("windowsBar:fullscreenWalkthrough", ToolBarSettings.WindowsBar.fullscreenWalkthrough, coll); /* fullscreenWalkthrough */
				ApplySetting("windowsBar:tabbedMDI", ToolBarSettings.WindowsBar.tabbedMDI, coll); /* tabbedMDI */
				ApplySetting("windowsBar:mdiLayoutCascade", ToolBarSettings.WindowsBar.mdiLayoutCascade, coll); /* mdiLayoutCascade */
				ApplySetting("windowsBar:mdiLayoutHorizontalTile", ToolBarSettings.WindowsBar.mdiLayoutHorizontalTile, coll); /* mdiLayoutHorizontalTile */
				ApplySetting("windowsBar:mdiLayoutVerticalTile", ToolBarSettings.WindowsBar.mdiLayoutVerticalTile, coll); /* mdiLayoutVerticalTile */
				ApplySetting("windowsBar:savePicture", ToolBarSettings.WindowsBar.savePicture, coll); /* savePicture */
				ApplySetting("windowsBar:setPointOfView", ToolBarSettings.WindowsBar.setPointOfView, coll); /* setPointOfView */
				// Some tools are registered under a GUID key rather than a text key, so the key is
				// looked up from the tool name.
				ApplySetting(Application.GetGuidFromTool("WindowsBar:YieldView").ToString(), ToolBarSettings.WindowsBar.graphicsView, coll); /* graphicsView */
				ApplySetting(Application.GetGuidFromTool("WindowsBar:PerspectiveView").ToString(), ToolBarSettings.WindowsBar.perspectiveView, coll); /* perspectiveView */

				/* View3DBar */
				ApplySetting("view3DBar:viewOrtho", ToolBarSettings.View3DBar.viewOrtho, coll); /* viewOrtho */
				ApplySetting("view3DBar:internalLights", ToolBarSettings.View3DBar.internalLights, coll); /* internalLights */
				ApplySetting("view3DBar:replaceMaterial", ToolBarSettings.View3DBar.replaceMaterial, coll); /* replaceMaterial */
				ApplySetting("view3DBar:replaceTexture", ToolBarSettings.View3DBar.replaceTexture, coll); /* replaceTexture */
				ApplySetting("view3DBar:editMaterial", ToolBarSettings.View3DBar.editMaterial, coll); /* editMaterial */
				ApplySetting("view3DBar:raytrace", ToolBarSettings.View3DBar.raytrace, coll); /* raytrace */
				ApplySetting("view3DBar:walkthroughMode", ToolBarSettings.View3DBar.walkthroughMode, coll); /* interactiveWalkthrough */
				ApplySetting("view3DBar:viewPointCombo", ToolBarSettings.View3DBar.viewPointCombo, coll); /* viewPointCombo */
				ApplySetting("view3DBar:addViewpointButton", ToolBarSettings.View3DBar.addViewpointButton, coll); /* addViewpointButton */
				ApplySetting("view3DBar:display", ToolBarSettings.View3DBar.DisplayModeTool.setting, coll); /* DisplayModeTool setting */
				ApplySetting("view3DBar:display:dispGTex", ToolBarSettings.View3DBar.DisplayModeTool.dispGTex, coll); /* dispGTex */
				ApplySetting("view3DBar:display:dispWire", ToolBarSettings.View3DBar.DisplayModeTool.dispWire, coll); /* dispWire */
				ApplySetting("view3DBar:display:dispHiddenLine", ToolBarSettings.View3DBar.DisplayModeTool.dispHiddenLine, coll); /* dispHiddenLine */
				ApplySetting("view3DBar:display:dispInklined", ToolBarSettings.View3DBar.DisplayModeTool.dispInklined, coll); /* dispInklined */
				ApplySetting("view3DBar:display:dispFullFeatured", ToolBarSettings.View3DBar.DisplayModeTool.dispFullFeatured, coll); /* dispFullFeatured */
				ApplySetting("view3DBar:background", ToolBarSettings.View3DBar.BackgroundModeTool.setting, coll); /* BackgroundModeTool setting */
				ApplySetting("view3DBar:background:backColor", ToolBarSettings.View3DBar.BackgroundModeTool.backColor, coll); /* backColor */
				ApplySetting("view3DBar:background:backGradient", ToolBarSettings.View3DBar.BackgroundModeTool.backGradient, coll); /* backGradient */
				ApplySetting("view3DBar:background:backPic", ToolBarSettings.View3DBar.BackgroundModeTool.backPic, coll); /* backPic */
				ApplySetting("view3DBar:background:backPicTile", ToolBarSettings.View3DBar.BackgroundModeTool.backPicTile, coll); /* backPicTile */
				ApplySetting("view3DBar:background:backPicCenter", ToolBarSettings.View3DBar.BackgroundModeTool.backPicCenter, coll); /* backPicCenter */
				ApplySetting("view3DBar:background:backPicEnvironment", ToolBarSettings.View3DBar.BackgroundModeTool.backPicEnvironment, coll); /* backPicEnvironment */

				/* ModificationBar */
				ApplySetting("modificationBar:modificationCategories", ToolBarSettings.ModificationBar.modificationCategories, coll); /* modificationCategories */
				ApplySetting(Application.GetGuidFromTool("ModificationBar:SelectWizard").ToString(), ToolBarSettings.ModificationBar.selectWizard, coll); /* selectWizard */
				ApplySetting(Application.GetGuidFromTool("ModificationBar:DeleteWizard").ToString(), ToolBarSettings.ModificationBar.deleteWizard, coll); /* deleteWizard */
				ApplySetting(Application.GetGuidFromTool("ModificationBar:CloseViewsWizard").ToString(), ToolBarSettings.ModificationBar.closeViewsWizard, coll); /* closeViewsWizard */

				/* MainMenu */
				ApplySetting("FileMenu:SaveAs", ToolBarSettings.MainMenu.FileMenu.saveAs, coll); /* SaveAs */
				ApplySetting("SettingsMenu:visuSettings", ToolBarSettings.MainMenu.SettingsMenu.visuSettings, coll); /* VisuProperties */
				ApplySetting("SettingsMenu:customHatchEdit", ToolBarSettings.MainMenu.SettingsMenu.customHatchEdit, coll); /* customHatchEdit */
				ApplySetting("OutputMenu:ReportsMenu:lists", ToolBarSettings.MainMenu.OutputMenu.ReportsMenu.lists, coll); /* Lists */
				ApplySetting("OutputMenu:ReportsMenu:roombook", ToolBarSettings.MainMenu.OutputMenu.ReportsMenu.roombook, coll); /* Roombook */
				ApplySetting("OutputMenu:3DOutput", ToolBarSettings.MainMenu.OutputMenu._3DOutput, coll); /* 3DOutput */
				ApplySetting("OutputMenu:2DFormats", ToolBarSettings.MainMenu.OutputMenu._2DFormats, coll); /* 2DFormats */
				ApplySetting("OutputMenu:batchOutput", ToolBarSettings.MainMenu.OutputMenu.batchOutput, coll); /* batchOutput */
				ApplySetting("OutputMenu:cNC", ToolBarSettings.MainMenu.OutputMenu.cNC, coll); /* cNC */
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// A tag that is missing from the collection, or maps to null, is skipped without a
		/// message. A failure is logged and does not stop the caller's remaining calls.
		/// </summary>
		public static void ApplySetting(string tag, eToolBarSetting setting, RootToolsCollection coll)
		{
			try
			{
				if (null != coll)
				{
					if (coll.Exists(tag))
					{
						ToolBase tool = coll[tag];
						if (null != tool)
						{
							bool visi = ToolBarSettingsApplier.ApplySetting(tool, setting);
						}
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Debug);
			}
		}
	}



	/// <summary>
	///		Loads the data of decorated or undecorated embedded resources.
	/// </summary>
	/// <remarks>
	///		Decorated resources can be compressed and <em>encrypted</em>.
	/// </remarks>
	internal class DecoratedResource
	{
		#region Constructors
		/// <summary>
		///		Initializes the static members of the DecoratedResource class.
		/// </summary>
		static DecoratedResource()
		{
			// Both streams are created once here and reused for every resource. Their Capacity
			// grows on demand as data is written.
			inflateStream = null;

			decodeStream = null;

			decompressCapacity = int.MaxValue;

			decodeStreamCapacity = int.MinValue;

			inflateStream = new MemoryStream(0);

			decodeStream = new MemoryStream(0);

			locker = new object();
		}
		/// <summary>
		///		Initializes a new instance of the DecoratedResource class.
		/// </summary>
		public DecoratedResource()
		{
		}
		#endregion Constructors

		#region Fields

		private static readonly object locker;
		private static readonly int decompressCapacity;
		private static readonly int decodeStreamCapacity;
		private static readonly MemoryStream inflateStream;
		private static readonly MemoryStream decodeStream;

		#endregion Fields

		#region Private Methods

		/// <summary>
		/// Gets the name component from the assemblies full name.
		/// </summary>
		private static string GetAssemblyName(Assembly assem)
		{
			string FULLNAME = assem.FullName;
			int CIndex = FULLNAME.IndexOf(',');
			if (CIndex >= 0)
				FULLNAME = FULLNAME.Substring(0, CIndex);
			return FULLNAME;
		}

		/// <summary>
		/// Gets the 8-byte public key token from the assemblies full name.
		/// </summary>
		private static byte[] GetAssemblyToken(Assembly assem)
		{
			try
			{
				string FULLNAME = assem.FullName;
				int TIndex = FULLNAME.IndexOf("PublicKeyToken=");
				if (TIndex < 0)
				{
					TIndex = FULLNAME.IndexOf("publickeytoken=");
				}
				if (TIndex < 0)
					return null;

				// 15 is the length of "PublicKeyToken=".
				TIndex += 15; // skip over "PublicKeyToken="

				// If the token is "null", we will (deliberately) bail out here.
				if (FULLNAME[TIndex] == 'n' || FULLNAME[TIndex] == 'N')
					return null;

				// The token is 16 hex characters, which is 8 bytes. If fewer characters follow, or
				// they are not hex, the exception is swallowed and null is returned.
				string HEXSTR = FULLNAME.Substring(TIndex, 16);
				System.Globalization.NumberStyles STYM = System.Globalization.NumberStyles.HexNumber;
				long KEY = long.Parse(HEXSTR, STYM);
				// GetBytes yields the bytes low-order first on little-endian machines, and the
				// reverse restores the textual order. For example, "0123456789abcdef" becomes 01
				// 23 45 67 89 AB CD EF.
				byte[] TOKBY = BitConverter.GetBytes(KEY);
				// Must do this little endian to big endian conversion...
				Array.Reverse(TOKBY);
				return TOKBY;
			}
			catch
			{
			}

			return null;
		}

		#endregion Private Methods

		#region Internal Methods

		/// <summary>
		///		Loads the data of a resource into an array.
		/// </summary>
		/// <remarks>
		///		<p>
		///		This method is <em>MT-safe</em> but can block the calling thread if another thread
		///		accesses the resources.
		///		</p>
		/// </remarks>
		/// <param name="stream">The resource to load.</param>
		/// <returns>The binary contents of the resource.</returns>
		internal static byte[] LoadData(Stream stream)
		{
			byte[] result;
			// This lock guards the shared static streams that DecodeData reuses, so two resources
			// are never decoded into the same buffer at once.
			Monitor.Enter(locker);
			try {
				// Call the main loader with the default access mode of 97L
				result = DecodeData(97L, stream);
			}
			finally {
				Monitor.Exit(locker);
			}

			return result;
		}
		/// <summary>
		/// The catch falls back to an unlocked decode. That is correct only while no other thread
		/// loads a resource at the same time.
		/// </summary>
		internal static byte[] LoadData(long accessMode, Stream stream) 
		{
			try {
				return LoadData(stream);
			}
			catch (System.Security.HostProtectionException) {
				// The host protects Monitor objects from use.
				// Load the data anyway even if not thread-safe.
				return DecodeData(97L, stream);
			}
		}
		/// <summary>
		///		Loads the data of a decorated or undecorated resource into an array.
		/// </summary>
		/// <remarks>
		///		<p>
		///		Undecorated resources are loaded <em>as is</em>. No deinflate or decryptions are done.
		///		</p>
		///		<p>
		///		When a resource is decorated, the stream is decrypted and deinflated.
		///		</p>
		/// </remarks>
		/// <param name="accessMode">Specifies either Data or Read.</param>
		/// <param name="stream">The stream of the resource.</param>
		/// <returns>The binary (decoded) contents of the resource.</returns>
		internal static byte[] DecodeData(long accessMode, Stream stream)
		{
			// resource bytes are extracted into this array.
			byte[] buf = null;

			// the stream the (decrypted) data is read from.
			Stream ms = stream;

			MemoryStream tempStm1 = null;

			// Skip the magic
			for (int i = 1; i < 4; i++)
			{
				int ftmp4 = stream.ReadByte();
			}

			// Get the options
			ushort compress = (ushort)stream.ReadByte();
			// NOT it
			compress = (ushort)~compress;

			// is the data encrypted?
			if ((compress & 0x2) != 0)
			{
				DESCryptoServiceProvider desCS = new DESCryptoServiceProvider();

				byte[] tmpIV = new byte[8];
				int ftmp1 = stream.Read(tmpIV, 0, 8);
				desCS.IV = tmpIV;

				byte[] key = new byte[8];
				int ftmp2 = stream.Read(key, 0, 8);

				// A null key indicates that the key must be taken from the current assembly.
				bool bTwiddle = true;
				for (int i = 0; i < 8; i++)
				{
					if (key[i] != 0)
					{
						bTwiddle = false;
						break;
					}
				}
				if (bTwiddle)
					key = GetAssemblyToken(Assembly.GetExecutingAssembly());

				desCS.Key = key;

				if (inflateStream == null) {
					// Capacity has not been specified, default to the compressed size
					if (decompressCapacity == 0x7fffffff) {
						inflateStream.Capacity = (int)stream.Length;
					} else {
						inflateStream.Capacity =  decompressCapacity;
					}
				}

				// inflateStream is static and shared by all calls. It is rewound and truncated
				// here so data from an earlier resource never trails the new one. Calls must not
				// overlap; LoadData serialises them with locker.
				inflateStream.Position = 0;
				inflateStream.SetLength(0);

				ICryptoTransform desCS_Decrypter = desCS.CreateDecryptor();

				int numberOfBytesToRead = desCS_Decrypter.InputBlockSize;
				int actualNumberOfBytesRead, ct1;
				byte[] DecryptionBuffer = new byte[desCS_Decrypter.OutputBlockSize];
				byte[] bytIn = new byte[desCS_Decrypter.InputBlockSize];

				// Decrypt
				long nPos = stream.Position;
				// Full blocks are decrypted here only while at least one more byte follows the
				// block. The last block, of 1 to InputBlockSize bytes, is left for
				// TransformFinalBlock, which removes the padding. For example, with 8-byte blocks
				// and 24 bytes after the header, the loop handles two blocks and
				// TransformFinalBlock handles the last 8.
				while (nPos + numberOfBytesToRead < stream.Length) {
					stream.Read(bytIn, 0, numberOfBytesToRead);
					ct1 = desCS_Decrypter.TransformBlock(bytIn, 0, numberOfBytesToRead, DecryptionBuffer, 0);
					inflateStream.Write(DecryptionBuffer, 0, ct1);
					nPos += numberOfBytesToRead;
				}

				// The stream must be seekable, because Length and Position decide how many bytes
				// remain.
				actualNumberOfBytesRead = stream.Read(bytIn, 0, (int)( stream.Length - nPos));
				byte[] ctt1 = desCS_Decrypter.TransformFinalBlock(bytIn, 0, (int)(stream.Length - nPos));
				inflateStream.Write(ctt1, 0, ctt1.Length);

				// From here on the inflate step reads the decrypted plaintext instead of the
				// resource stream.
				ms = inflateStream;

				// reset the memory streams read/write seeker
				ms.Position = 0;

				tempStm1 = inflateStream;
			}

			if ((compress & 0x8) != 0)
			{
				if (decodeStream == null) {
					// Capacity has not been specified, default to the compressed size
					if (decodeStreamCapacity == int.MinValue) {
						decodeStream.Capacity = (int)ms.Length * 2;
					} else {
						decodeStream.Capacity = decodeStreamCapacity;
					}
				}

				// decodeStream is shared like inflateStream and is emptied before each use.
				decodeStream.Position = 0;
				decodeStream.SetLength(0);

				DeflateStream deflateStream = new DeflateStream(ms, CompressionMode.Decompress);

				int numberOfBytes = 1000;

				// buffer for the inflated bytes
				byte[] res = new byte[numberOfBytes];

				int ct;
				// A read that returns fewer than 1000 bytes ends the loop, so a short read counts
				// as the end of the inflated data.
				do {
					ct = deflateStream.Read(res, 0, numberOfBytes);
					// Write them out.
					if (ct > 0) {
						decodeStream.Write(res, 0, ct);
					}
				} while (ct >= numberOfBytes);

				tempStm1 = decodeStream;
			}

			// ToArray returns a new array. The caller's result therefore stays valid when the
			// shared stream is reset by the next load.
			if (tempStm1 != null)
				return tempStm1.ToArray();

			// Allocate a buffer for the resource
			buf = new byte[stream.Length-stream.Position];

			// Read to 'buf'
			int ctt;
			ctt = stream.Read(buf, 0, buf.Length);

			return buf;

		}

		#endregion Internal Methods

	}

}

namespace Brivelin.CyApp
{
	using System;
	using System.ComponentModel;
	using System.Windows.Forms;

	using Brivelin.CyCore;
	using Brivelin.CyCore.Settings;
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Win32;

	/// <summary>
	/// 2D drawing view of a document.
	/// </summary>
	public class View2D : MDIChild
	{
		internal View2D() : this(null, null, null)
		{
		}

		public View2D(Form mdiParent, Document document, ViewMan2D viewMan) : this(mdiParent, document, viewMan, Guid.Empty, null)
		{
		}
		internal View2D(Form mdiParent, Document document, ViewMan2D viewMan, Guid viewMapGuid, CyFormProps cyFormProps) : base(mdiParent, document, viewMapGuid, cyFormProps)
		{
			this.InitializeComponent();

			// For performance of OnPaint
			this.SetStyle(ControlStyles.UserPaint | ControlStyles.Opaque | ControlStyles.AllPaintingInWmPaint, true);
			this.UpdateStyles();

			// The ViewMan must produce a ViewMap2D. Any other result aborts construction with an
			// exception.
			ViewMap2D viewMap = viewMan.CreateViewMap(this) as ViewMap2D;
			if (null == viewMap)
				throw new Brivelin.PrilaZo.BaseInvalidOperationException("Failed to create ViewMap for View");

			this.SetViewMap(viewMap);

			string viewName = ResourceHelper.GetString("Name");
			this.Text = this.Document.DocumentName + Document.docNameViewNameSeperator + viewName;

		}

		public override bool IsGraphicView
		{
			get { return true; }
		}

		private void View2D_Load(Object sender, EventArgs e)
		{
			BView2D view = this.viewMap.ViewFoil as BView2D;
			if (null != view)
			{
				// A stored coordinate transform takes precedence over the section line and the
				// default extents.
				if (!view.PersistentCoordTrans.Equals(ViewMap2D.CoordTrans.Empty))
				{
					ViewMap2D viewMap2D = this.viewMap as ViewMap2D;
					if (viewMap2D != null)
					{
						viewMap2D.InitViewMap(view.PersistentCoordTrans);
					}
					return;
				}
			}

			/* section view or 2D geometry */
			if (this.ViewMap.ViewMan is ViewManSection)
			{
				ViewManSection viewManSection = this.ViewMap.ViewMan as ViewManSection;
				if (viewManSection != null)
				{
					if (viewManSection.SectionData != null)
					{
						Line3 line = viewManSection.SectionData.TotalSectionLine;
						this.ViewMap.InitViewMap(line.p1, line.p2);
						return;
					}
				}
				// Section views without section data fall back to a 3D box from -1 to 7 on every
				// axis. Plain 2D views use the same square with z = 0.
				this.ViewMap.InitViewMap(new Vector3(-1.0, -1.0, -1.0), new Vector3(7.0, 7.0, 7.0));
			}
			else
			{
				this.ViewMap.InitViewMap(new Vector3(-1.0, -1.0, 0), new Vector3(7.0, 7.0, 0));
			}
		}

		private void View2D_Activated(Object sender, EventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnActivated(sender, e);
			}
			this.Document.DocUndoManager.Activate();
		}
		private void View2D_Deactivate(Object sender, EventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnDeactivated(sender, e);
			}
			this.Document.DocUndoManager.Deactivate();
		}
		private void View2D_Paint(Object sender, PaintEventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnPaint(sender, e);
			}
		}
		private void View2D_SizeChanged(Object sender, EventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnSizeChanged(sender, e);
			}
		}
		private void View2D_Move(Object sender, EventArgs e) {
		}
		private void View2D_Closing(Object sender, CancelEventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnClosing(sender, e);
			}
		}
		private void View2D_Closed(Object sender, EventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnClosed(sender, e);
			}
			// After Closed, every handler sees a null view map and does nothing.
			this.viewMap = null;
		}

		private void View2D_KeyUp(object sender, KeyEventArgs e)
		{
			// Ctrl+Space opens the 2D settings page and is not passed on to the view map.
			if (e.KeyCode == Keys.Space)
			{
				if (e.Control)
				{
					DialogResult result = Brivelin.CyCore.Application.Settings.ShowDialog(Brivelin.CyCore.Application.MDIWindow, DialogCreateFlags.Modal | DialogCreateFlags.Snap); // this version's dialog has no page type: it opens at its first page
					e.Handled = true;
					return;
				}
			}

			if (this.viewMap != null)
			{
				viewMap.OnKeyUp(sender, e);
			}
		}
		private void View2D_KeyDown(object sender, KeyEventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnKeyDown(sender, e);
			}
		}
		private void View2D_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnDragDrop(sender, e);
			}
			// Focus returns to this view after a drop, so keyboard input reaches it again.
			Brivelin.PrilaZo.Win32.User32Api.SetFocus(this.Handle);
		}
		private void View2D_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// Dragging something over an MDI frame doesn't activate the frame, let alone
			// the child, so bang the frame and child, else we can't drop onto them.
			if (!this.MdiParent.Focused)
				this.MdiParent.Activate();
			if (!this.Focused)
				this.Activate();

			if (this.viewMap != null)
			{
				viewMap.OnDragEnter(sender, e);
			}
		}
		private void View2D_DragLeave(object sender, System.EventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnDragLeave(sender, e);
			}
		}
		private void View2D_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnDragOver(sender, e);
			}
		}
		private void View2D_GiveFeedback(object sender, System.Windows.Forms.GiveFeedbackEventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnDragGiveFeedback(sender, e);
			}
		}
		private void View2D_QueryContinueDrag(object sender, System.Windows.Forms.QueryContinueDragEventArgs e)
		{
			if (this.viewMap != null)
			{
				viewMap.OnQueryContinueDrag(sender, e);
			}
		}
		protected override bool ProcessDialogKey(Keys keyData)
		{
			// We have to override ProcessDialogKey method for getting notified for tab key press (see MSDN)
			if (this.viewMap == null)
			{
				return base.ProcessDialogKey(keyData);
			}
			else
			{
				// The view map is asked first, which is how it receives Tab and other dialog keys.
				// The base handling runs only when the view map returns false.
				if (!this.viewMap.ProcessDialogKey(keyData))
				{
					return base.ProcessDialogKey(keyData);
				}
				else
				{
					return true;
				}
			}
		}

		#region Windows Form Designer generated code
		protected override void OnPaintBackground(PaintEventArgs pevent) {
		}
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(View2D));
			this.SuspendLayout();
			// 
			// View2D
			// 
			this.AllowDrop = true;
			resources.ApplyResources(this, "$this");
			this.BackColor = System.Drawing.Color.White;
			this.Name = "View2D";
			this.ViewName = "View2D";
			this.QueryContinueDrag += new System.Windows.Forms.QueryContinueDragEventHandler(this.View2D_QueryContinueDrag);
			this.DragDrop += new System.Windows.Forms.DragEventHandler(this.View2D_DragDrop);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.View2D_Paint);
			this.SizeChanged += new System.EventHandler(this.View2D_SizeChanged);
			this.DragOver += new System.Windows.Forms.DragEventHandler(this.View2D_DragOver);
			this.Activated += new System.EventHandler(this.View2D_Activated);
			this.Deactivate += new System.EventHandler(this.View2D_Deactivate);
			this.Move += new System.EventHandler(this.View2D_Move);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.View2D_Closing);
			this.Closed += new System.EventHandler(this.View2D_Closed);
			this.GiveFeedback += new System.Windows.Forms.GiveFeedbackEventHandler(this.View2D_GiveFeedback);
			this.DragEnter += new System.Windows.Forms.DragEventHandler(this.View2D_DragEnter);
			this.DragLeave += new System.EventHandler(this.View2D_DragLeave);
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.View2D_KeyDown);
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.View2D_KeyUp);
			this.Load += new System.EventHandler(this.View2D_Load);
			this.ResumeLayout(false);
		}
		#endregion

	}
}
