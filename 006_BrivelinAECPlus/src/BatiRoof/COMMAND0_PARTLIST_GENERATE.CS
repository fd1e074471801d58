using System;
using System.Text;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using System.Resources;
using System.Runtime.Serialization;
using System.Diagnostics;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Export;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyAEC.Elements.Roof;
using Infragistics.Win;
using System.Collections.Generic;
using System.Reflection.Emit;
using System.Security.AccessControl;
using System.Xml.Serialization;
using System.Drawing;
using Infragistics.Win.Misc;

namespace Brivelin.AECPlus.BatiRoof
{
	#region TiePieceCollection class

	[Serializable]
	public class TiePieceCollection : System.Collections.CollectionBase, ICloneable
	{
		#region TiePieceCollection class - constructor

		public TiePieceCollection()
		{
		}

		#endregion

		#region TiePieceCollection class - public methods

		public object Clone()
		{
			TiePieceCollection col = new TiePieceCollection();
			foreach (TiePiece tiePiece in this)
				col.Add(tiePiece.Clone() as TiePiece);

			return col;
		}

		public bool Contains(TiePiece obj)
		{ 
			return List.Contains(obj); 
		}

		public int Add(TiePiece obj)
		{ 
			return List.Add(obj); 
		}

		public void AddRange(TiePieceCollection col)
		{
			foreach (TiePiece tiePiece in col)
			{
				int nIndex = this.Add(tiePiece);
			}
		}

		public int IndexOf(TiePiece obj)
		{ 
			return List.IndexOf(obj); 
		}

		public void Remove(TiePiece obj)
		{ 
			List.Remove(obj);
		}

		public TiePiece this[int i]
		{
			get { return (TiePiece)List[i]; }
			set { List[i] = value; }
		}

		#endregion
	}

	#endregion

	#region WoodenPartListData class

	[Serializable]
	public class WoodenPartListData : ReportData, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Static Data

		public static WoodenPartListData Empty = new WoodenPartListData();

		#endregion

		#region WoodenPartListData class - private data

		private BaseObjectCollList mRoofCollection = new BaseObjectCollList();
		private BaseObjectCollList mRestCollection = new BaseObjectCollList();
		List<AECNcNodeElement> mSelectedTimbers;
		#endregion

		#region WoodenPartListData class - private methods

		private NcTree GetNcTreeFromRoofShape(BaseRoofShape roofShape)
		{
			NcTree tree = new NcTree();
			foreach (BaseObject obj in roofShape.FindChildren(null, true))
			{
				AECNcNodeElement seg = obj as AECNcNodeElement;
				if (null != seg)
				{
					NcNode bough = tree.Root.InsertBough((NcNode)seg.Bough);
					NcAttributeCollection attributes = bough.Attributes;
					attributes.SetValue("Material", seg.Material.Name, false);
				}
			}
			return tree;
		}

		private NcTree GetNcTreeFromAECNcNodeElements(BaseObjectCollList objects)
		{
			NcTree tree = new NcTree();
			foreach (BaseObject obj in objects)
			{
				AECNcNodeElement seg = obj as AECNcNodeElement;
				if (null != seg)
				{
					if ((null != seg.FindParent(typeof(BaseRoofShape)) as AECRoofElement) ||
						(null != seg.FindParent(typeof(BaseDormerShape)) as AECRoofElement))
					{
						//Nothing to do, it is already added:
					}
					else
					{
						NcNode bough = tree.Root.InsertBough((NcNode)seg.Bough);
						NcAttributeCollection attributes = bough.Attributes;
						attributes.SetValue("Material", seg.Material.Name, false);
					}
				}
			}
			return tree;
		}

		private NcNode GetNcNodeFromAECNcNodeElementAddingProperties(AECNcNodeElement element)
		{
			//If the node corresponds to a crossbeam already on a roof shape, exit,
			//it will be added separately:
			if (element.FindParent(typeof(BaseRoofShape)) as AECRoofElement != null)
			{
				return null;
			}
			if (element.FindParent(typeof(BaseDormerShape)) as AECRoofElement != null)
			{
				return null;
			}

			NcNode newAllRoofNode = element.Bough.Clone() as NcNode;
			NcAttributeCollection attributes = newAllRoofNode.Attributes;
			attributes.SetValue("Material", element.Material.Name, false);

			return newAllRoofNode;
		}

		public bool CreateWoodenPartList(bool preview)
		{
			try
			{
				WoodenPartListInfo info = new WoodenPartListInfo(false, mRoofCollection, mRestCollection);
				List<WoodenListStory> stories = info.GetWoodenPartList(mSelectedTimbers);

				if (stories == null)
				{
					return false;
				}

				if (preview)
				{
					WoodenPartListPreviewDlg dialog = new WoodenPartListPreviewDlg(stories);
					dialog.ShowDialog();
				}
				return true;
			}

			catch (Exception exc)
			{
				Logging.Log(this, exc.StackTrace, LoggingType.Debug);
				return false;
			}
		}
		#endregion

		#region  WoodenPartListData class - public properties

		public BaseObjectCollList RoofCollection
		{
			get
			{
				return mRoofCollection;
			}
			set
			{
				mRoofCollection = value;
			}
		}

		public BaseObjectCollList RestCollection
		{
			get
			{
				return mRestCollection;
			}
			set
			{
				mRestCollection = value;
			}
		}

		public List<AECNcNodeElement> SelectedTimbers
		{
			get
			{
				return mSelectedTimbers;
			}
			set
			{
				mSelectedTimbers = value;
			}
		}
		#endregion

		#region WoodenPartListData class - constructors

		public WoodenPartListData()
		{
			CyDialogDefaultsEventArgs args = new CyDialogDefaultsEventArgs();
			args.ConfigCategory = GlobalConfig.Categories[GlobalConfig.GetCategoryName(CyConfigCategoryType.DefaultDialogData, this)];

			bool result = ReadDefaults(args);
		}

		public WoodenPartListData(WoodenPartListData source)
		{
			if (null == source)
				throw new BaseArgumentNullException("source", "WoodenPartListData");

			CopyValuesFrom(source);
		}	
		#endregion

		#region WoodenPartListData class - protected Constructors
		protected WoodenPartListData(SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}
		#endregion

		#region WoodenPartListData class - public methods

		public override void CopyValuesTo(CyDialogData destination)
		{
			if (null == destination)
				throw new BaseArgumentNullException("destination");
			if (destination == this)
				return;

			WoodenPartListData destWoodenPartListData = destination as WoodenPartListData;
			if (null == destWoodenPartListData)
				throw new BaseArgumentException("destination must be an instance of WoodenPartListData");

			base.CopyValuesTo(destination);

			destWoodenPartListData.mRoofCollection = mRoofCollection;
			destWoodenPartListData.mRestCollection = mRestCollection;
			destWoodenPartListData.mSelectedTimbers = mSelectedTimbers;
			
		}

		public override bool AddDialogPages(CyDialogPageArgs args)
		{
			if (null == args)
				return false;

			//Report Profile
			ReportDataPage profilePage = new ReportDataPage();
			profilePage.TreeImage = ResourceHelper.LoadBitmap("Brivelin.AECPlus.BatiRoof.Bitmaps.ReportProfile.ico", 16) as Image;
			profilePage.ListImage = ResourceHelper.LoadBitmap("Brivelin.AECPlus.BatiRoof.Bitmaps.ReportProfile_32.bmp", 32) as Image;
			profilePage.SetDataReference(this);
			if (args.ParentPageNode != null)
			{
				args.ParentPageNode.PageNodes.Add(profilePage);
			}
			else
			{
				args.PageContainer.PageNodes.Add(profilePage);
			}

			WoodenPartListPage woodenPartListPage = new WoodenPartListPage();
			woodenPartListPage.TreeImage = ResourceHelper.LoadBitmap("Brivelin.AECPlus.BatiRoof.Bitmaps.RoofReport.ico", 16) as Image;
			woodenPartListPage.ListImage = ResourceHelper.LoadBitmap("Brivelin.AECPlus.BatiRoof.Bitmaps.CARPARAM1.bmp", 32) as Image;
			
			woodenPartListPage.Text = ResourceHelper.GetString("UI_ROOF_REPORT_DIALOG_TITLE");
			woodenPartListPage.SetDataReference(this);
			if (args.ParentPageNode != null)
			{
				args.ParentPageNode.PageNodes.Add(woodenPartListPage);
			}
			else
			{
				args.PageContainer.PageNodes.Add(woodenPartListPage);
			}


			return true;
		}

		//Reads the defaults from the config file. returns true if all defaults were read from the config object and false otherwise:
		public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory cogfigRoot = eventArgs.ConfigCategory;
			
			return base.ReadDefaults(eventArgs);
		}

		//Writes the defaults to the config file.  returns true if all defaults were written from the config object and false otherwise:
		public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory cogfigRoot = eventArgs.ConfigCategory;
			
			return base.WriteDefaults(eventArgs);
		}
		
		#endregion

		#region ICloneable Members
		public override object Clone()
		{
			return new WoodenPartListData(this);
		}
		#endregion
		#region ISerializable Members
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}
		#endregion
	}

	#endregion

	#region WoodenPartListPage UI class

	public partial class WoodenPartListPage : CyUserDialogPage
	{
		#region WoodenPartListPage private methods
		private void VerifyRealPageHandler(object sender, EventArgs e)
		{
			this.OnDialogPageChanged(sender, e);
		}

		private void InitializeRealPage()
		{
			InitializeWoodenPartListDialog();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
					components.Dispose();
			}

			base.Dispose(disposing);
		}

		private void InitializeWoodenPartListDialog()
		{

			ComponentResourceManager resources = new ComponentResourceManager(typeof(WoodenPartListPage));
			this.WoodenPartListExportButton = new Infragistics.Win.Misc.UltraButton();
			this.WoodenPartListPreviewButton = new Infragistics.Win.Misc.UltraButton();
			this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// WoodenPartListExportButton
			// 
			resources.ApplyResources(this.WoodenPartListExportButton, "WoodenPartListExportButton");
			this.WoodenPartListExportButton.Name = "WoodenPartListExportButton";
			this.WoodenPartListExportButton.Click += new System.EventHandler(this.WoodenPartListExportButton_Click);
			// 
			// WoodenPartListPreviewButton
			// 
			resources.ApplyResources(this.WoodenPartListPreviewButton, "WoodenPartListPreviewButton");
			this.WoodenPartListPreviewButton.Name = "WoodenPartListPreviewButton";
			this.WoodenPartListPreviewButton.Click += new System.EventHandler(this.WoodenPartListPreviewButton_Click);
			// 
			// ultraLabel1
			// 
			resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
			this.ultraLabel1.Name = "ultraLabel1";
			// 
			// WoodenPartListPage
			// 
			this.Controls.Add(this.ultraLabel1);
			this.Controls.Add(this.WoodenPartListPreviewButton);
			this.Controls.Add(this.WoodenPartListExportButton);
			resources.ApplyResources(this, "$this");
			this.Name = "WoodenPartListPage";
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		#region WoodenPartListPage protected methods

		#region WoodenPartListPage public methods
		public override void PostInitialize()
		{
			base.PostInitialize();
			InitializeRealPage();
		}
		#endregion

		#region WoodenPartListPage event handlers

		private void WoodenPartListExportButton_Click(object sender, EventArgs e)
		{
			WoodenPartListData data = Data as WoodenPartListData;
			if(null != data)
			{
				bool ret = data.CreateWoodenPartList(true);
			}
		}

		private void WoodenPartListPreviewButton_Click(object sender, EventArgs e)
		{
			WoodenPartListData data = Data as WoodenPartListData;
			if (null != data)
			{
				bool ret = data.CreateWoodenPartList(false);
			}
		}
		#endregion
		#endregion

		#region WoodenPartListPage constructors
		public WoodenPartListPage() : this(false)
		{
		}
		public WoodenPartListPage(bool preInitialize)
		{
			if (preInitialize)
			{
				this.preInitialized = true;
				ResourceManager resources = new ResourceManager(this.GetType());
				preInitSize = (Size)resources.GetObject("$this.preInitSize");
				preInitText = resources.GetString("$this.Caption");
			}
			else
			{
				InitializeRealPage();
			}
		}
		#endregion

		#region WoodenPartListPage Updating UI from the Page's shown Data

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			if (updatingDialogData)
				return UpdateDialogDataResult.NoChanges;
			WoodenPartListData data = Data as WoodenPartListData;
			if (data == null)
				return UpdateDialogDataResult.NoData;
			UpdateDialogDataResult result = UpdateDialogDataResult.NoChanges;
			if (updateDialogData == false)
			{
				updatingDialogData = true;
				result = UpdateDialogDataResult.DialogUpdated;
			}
			else result = UpdateDialogDataResult.DialogUpdated;
			updatingDialogData = false;
			return result;
		}

		#endregion
	}

	#endregion
}
