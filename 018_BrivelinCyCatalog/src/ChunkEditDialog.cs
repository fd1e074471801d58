/*
 * Loads one object file into a 3D preview, shows its extents, and lets the user choose, for each
 * chunk data page, an operation on the node's non-visual chunks. The constructor fills the
 * operation list. OnInitDialog then loads the node, removes duplicate chunks if the user agrees,
 * builds the pages from the chunks that already exist, and sizes the dialog to the largest page.
 * SelectionChanged and OperationChanged keep each page's chosen operation in step with the
 * operation combo box. On OK, OnFinishingDialog writes or removes each page's chunk on the shared
 * mObjectNode, bakes the rotation into the geometry, and saves the file back to mObjectPath.
 */
namespace Brivelin.CyCatalog
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using Infragistics.Win.Misc;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Controls;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.IO;
	using Brivelin.PrilaZo.Collections;
	using Brivelin.CyCatalog.ChunkData;
	using Brivelin.MeltaBex.Public;
	using Brivelin.CyMath;

	/// <summary>
	/// Provides an interface for editing local display chunks.
	/// </summary>
	public class ChunkEditDialog : CyDialog
	{
		/// <summary>
		/// Set once in the constructor; the parameterless constructor leaves it empty. It is used
		/// both to load and to save the object, and as the path label text.
		/// </summary>
		private readonly string				mObjectPath;
		/// <summary>
		/// Null when the preview returned no node for the path; every chunk helper and rotate
		/// handler checks for this before touching it.
		/// </summary>
		private ISceneNode					mObjectNode;
		private Brivelin.Preview.BrivelinPreview mPreview;
		private Panel						mPreviewGroup;
		private UltraGroupBox				mExtendsGroup;
		private NumericEditor				mXExtendsEditor;
		private NumericEditor				mYExtendsEditor;
		private NumericEditor				mZExtendsEditor;
		private PathLabel					mObjectPathLabel;
		private Label						mPreviewLabel;
		private Label						mXLabel;
		private Label						mYLabel;
		private Label						mZLabel;
		private Panel						mDataPage;
		private Label						mPageLabel;
		private ComboBox					mDataComboBox;
		private ComboBox					mOperationComboBox;
		private Label						mOperationLabel;
		private Label						mPageEditLabel;
		private Label						mPageDescLabel;
		/// <summary>
		/// Container for to transform controls.
		/// </summary>
		private GroupBox mTransformControlGroup;
		private Infragistics.Win.Misc.UltraButton mXYRotateButton;
		private Infragistics.Win.Misc.UltraButton mZRotateButton;
		private ToolTip mToolTip;
		private Infragistics.Win.Misc.UltraButton mCenterViewButton;
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Creates a new chunk edit dialog.
		/// </summary>
		public ChunkEditDialog() : this(string.Empty)
		{
		}

		/// <summary>
		/// Creates a new chunk edit dialog for the specified file.
		/// </summary>
		/// <param name="path">The path of the object file.</param>
		public ChunkEditDialog(string path) : base(DialogCreateFlags.SizableArrow | DialogCreateFlags.None)
		{
			// Must run before the snap settings below, because it creates mPreview; the
			// assignments that follow then override the designer's values, for example radius 16
			// becomes 10 and snap points become visible.
			InitializeComponent();

			mObjectPath = path;
			mPreview.SnapEnabled = true;
			mPreview.SnapPointsVisible = true;
			mPreview.SnapPointRadius = 10;
			mPreview.SnapPointColor = Color.Blue;
			mPreview.SnapPointHighlightColor = Color.Red;

			// Update the operation combo box
			mOperationComboBox.Items.Clear();
			// Items are added in Enum.GetValues order, and elsewhere a combo index and a
			// ChunkDataOperationType are cast to each other directly. That only holds while the
			// enum values run 0, 1, 2… in this order.
			foreach (Object item in Enum.GetValues(typeof(ChunkDataOperationType)))
				mOperationComboBox.Items.Add(ResourceHelper.GetString(string.Format("ChunkEdit.Operations0x{0}", (ChunkDataOperationType)item)));
			// This fires OperationChanged, but the data combo box is still empty, so
			// SelectedChunkDataItem is null and nothing is stored.
			mOperationComboBox.SelectedIndex = 0;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Initializes the dialog.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected override void OnInitDialog(object sender, CyInitDialogEventArgs e)
		{
			// Load the preview model
			mObjectNode = mPreview.AddObject(mObjectPath);
			if (mObjectNode != null)
				mObjectNode.HardCenterObject();
			mPreview.CurrentObject = mObjectNode;
			mPreview.ShowAll();

			// Update the dialog controls
			if (mObjectNode != null)
			{
				// The Y editor shows the node's z extent and the Z editor shows its y extent.
				Vector3 extends = mObjectNode.GetWorldExtends();
				mXExtendsEditor.Value = extends.x;
				mYExtendsEditor.Value = extends.z;
				mZExtendsEditor.Value = extends.y;
			}
			mObjectPathLabel.Text = mObjectPath;
			this.ToolTips.SetToolTip(this.mObjectPathLabel, this.mObjectPathLabel.Text);

			// Fix any duplicated chunks
			this.FixDuplicatedChunks();

			// Load the chunk pages
			mDataComboBox.Items.Clear();
			// Each page looks up its chunk on mObjectNode, so pages can only be added after the
			// node is loaded above.
			int chunkSymIndex = this.AddChunkDataPage(new SymbolChunkPage());
			int chunkInfoIndex = this.AddChunkDataPage(new InfoChunkPage());
			int chunkPDFIndex = this.AddChunkDataPage(new PDFChunkPage(this));
            // The event is static, so subscribers see every instance; they receive this dialog as
            // sender and null arguments, and can call AddChunkDataPage to append their own pages.
            if (AddingChunkDataPages != null) // Allow additions to this dialog
                AddingChunkDataPages(this, null);

			// Determine our dialog size
			Size size = new Size();

            // Width and height are maximised separately. For example, pages of 300x200 and 250x320
            // give a required size of 300x320.
            foreach (ChunkDataComboBoxItem item in mDataComboBox.Items)
			{
				item.Page.Initialize();
				if (size.Height < item.Page.Size.Height)
					size.Height = item.Page.Size.Height;
				if (size.Width < item.Page.Size.Width)
					size.Width = item.Page.Size.Width;
            }

			// Use the first page
			mDataComboBox.SelectedIndex = 0;

			// Adjust our size properly...
			Height += size.Height - mDataPage.Height;

			// Width left over beside the data panel and its two 8-pixel margins. For example, a
			// Width of 700 with a 400-wide panel gives 284; a widest page of 450 then gives
			// 8+450+8+284 = 750.
			int extraDataPaneWidth = this.Width - 8 /* this.Left */ - mDataPage.Width - 8 /* mDataPage.Left */;
			Width = 8 /* this.Left */ + size.Width + 8 /* mDataPage.Left */ + extraDataPaneWidth;
		}

		/// <summary>
		/// Handles the completion of the dialog and saves the chunk data back out to the object as necessary.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected override void OnFinishingDialog(object sender, CyFinishDialogEventArgs e)
		{
			// Any result other than OK leaves the node and the file untouched.
			if (e.Result != DialogResult.OK)
				return;

			foreach (ChunkDataComboBoxItem item in mDataComboBox.Items)
			{
				// Update our state to accomodate the user choice
				ChunkDataOperationType operation = item.Operation;

				// If we going to add data with an existing chunk, ask the user to replace instead
				if (operation == ChunkDataOperationType.Add)
				{
					// Existing was fixed when the page was added, from whether the node held a
					// chunk with that ID.
					if (item.Existing)
					{
						// Yes keeps Add, which appends a second chunk with the same ID; No
						// switches to AddReplace; Cancel keeps the dialog open and stops here, but
						// items processed earlier remain applied to mObjectNode in memory.
						DialogResult result = MessageBox.Show(this, string.Format(ResourceHelper.GetString("ChunkEdit.AddNonUniqueChunkWarning"), Environment.NewLine), string.Format(ResourceHelper.GetString("ChunkEdit.AddNonUniqueChunk"), item.Text), MessageBoxButtons.YesNoCancel);
						if (result == DialogResult.Cancel)
						{
							e.Cancel = true;
							return;
						}
						if (result == DialogResult.No)
							operation = ChunkDataOperationType.AddReplace;
					}
				}

				// Get the file chunk
				FileChunk fileChunk = null;

				// Only operations that store data make the page serialise itself; for None and
				// Remove, fileChunk stays null.
				switch (operation)
				{
					case ChunkDataOperationType.None:
					case ChunkDataOperationType.Remove:
						break;
					default:
						fileChunk = item.Page.WriteChunk();
						break;
				}

				// Add always appends; AddReplace overwrites the first chunk with the same ID or
				// appends if there is none; Replace only overwrites; Remove drops the first chunk
				// with the page's ID; None does nothing.
				switch (operation)
				{
					case ChunkDataOperationType.Add:
						bool b = SetFileChunk(fileChunk, true, false);
						break;
					case ChunkDataOperationType.AddReplace:
						bool b2 = SetFileChunk(fileChunk, true, true);
						break;
					case ChunkDataOperationType.Remove:
						this.RemoveFileChunk(item.Page.ChunkID);
						break;
					case ChunkDataOperationType.Replace:
						bool b3 = SetFileChunk(fileChunk, false, true);
						break;
				}
			}

			// Without a node nothing is saved; the chunk operations above have already returned
			// false.
			if (mObjectNode == null)
				return;

			// Apply the transform to geometry
			mObjectNode.ApplyTransformToGeometry();

			// Save it out
			bool result2 = this.mPreview.SaveObject(mObjectNode, mObjectPath);
			// A failed save is logged with the path and keeps the dialog open.
			if (!result2)
			{
				Logging.Log(this, "OnFinishingDialog", mObjectPath, LoggingType.Error);
				e.Cancel = true;
			}

		}

		/// <summary>
		/// Handles the event where the selection in the associative pane has changed.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void SelectionChanged(object sender, EventArgs e)
		{
			// Show the selected page
			mDataPage.Controls.Clear();
			mDataPage.Controls.Add(this.SelectedPage);
			if (this.SelectedChunkDataItem.Existing)
				mPageDescLabel.Text = ResourceHelper.GetString("ChunkEdit.ExistingChunk");
			else
				mPageDescLabel.Text = ResourceHelper.GetString("ChunkEdit.NewChunk");

			// Show the operation of the selected page
			this.updatingDialogData = true;
			mOperationComboBox.SelectedIndex = (int)this.SelectedChunkDataItem.Operation;
			this.updatingDialogData = false;
		}

		/// <summary>
		/// Handles the event where the operation combobox changes.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OperationChanged(object sender, EventArgs e)
		{
			// Set only while SelectionChanged is syncing the combo box to the selected page.
			if (this.updatingDialogData)
				return;

			ChunkDataComboBoxItem item = SelectedChunkDataItem;
			if (item != null)
				item.Operation = (ChunkDataOperationType)mOperationComboBox.SelectedIndex;
		}

		/// <summary>
		/// Occurs during initialization when the dialog adds the data pages.
		/// </summary>
		[Category("Common"), Description("Occurs during initialization when the dialog adds the data pages.")]
		public static event EventHandler AddingChunkDataPages;

		/// <summary>
		/// Gets the preview control.
		/// </summary>
		public Brivelin.Preview.BrivelinPreview PreviewControl
		{
			get
			{
				return mPreview;
			}
		}

		/// <summary>
		/// Gets the path of the object that we are editing.
		/// </summary>
		public string ObjectFile
		{
			get
			{
				return mObjectPath;
			}
		}

		/// <summary>
		/// Gets the current object node that is displayed and being edited.
		/// </summary>
		public ISceneNode ObjectNode
		{
			get
			{
				return mObjectNode;
			}
		}

		/// <summary>
		/// Gets the selected chunk data item.
		/// </summary>
		private ChunkDataComboBoxItem SelectedChunkDataItem
		{
			get
			{
				// Returns null when nothing is selected (index -1) or the index is past the end of
				// the list.
				int index = mDataComboBox.SelectedIndex;
				if (index < 0 || index >= mDataComboBox.Items.Count)
					return null;
				return (ChunkDataComboBoxItem)mDataComboBox.Items[index];
			}
		}

		/// <summary>
		/// Gets the selected chunk data page.
		/// </summary>
		private ChunkDataPage SelectedPage
		{
			get
			{
				ChunkDataComboBoxItem item = this.SelectedChunkDataItem;
				if (item == null)
					return null;
				return item.Page;
			}
		}

		/// <summary>
		/// Adds a chunk data page.
		/// </summary>
		/// <param name="dataPage">The data page to add.</param>
		/// <returns>The index of the added page.</returns>
		public int AddChunkDataPage(ChunkDataPage dataPage)
		{
			// Validate
			if (dataPage == null)
				throw new BaseArgumentNullException("dataPage");

			// Get the data page
			FileChunk fileChunk = GetFileChunk(dataPage.ChunkID);
			// This flag becomes the item's Existing value, which picks the existing/new label and
			// triggers the duplicate warning for Add.
			bool exists = (fileChunk != null);
			if (exists)
				dataPage.ReadChunk(fileChunk);
			ChunkDataComboBoxItem item = new ChunkDataComboBoxItem(dataPage, exists);

			// Add the page to the data combobox
			return mDataComboBox.Items.Add(item);
		}

		/// <summary>
		/// Gets the file chunk with the specified chunk ID.
		/// </summary>
		/// <param name="chunkId">The ID of the chunk to fetch.</param>
		/// <returns>The chunk if it could be found, otherwise null.</returns>
		private FileChunk GetFileChunk(FourCC chunkId)
		{
			if (mObjectNode == null)
				return null;
			// Returns the first chunk whose ChunkID matches.
			foreach (FileChunk chunk in mObjectNode.NonVisualChunks)
				if (chunk.ChunkID == chunkId)
					return chunk;
			return null;
		}

		/// <summary>
		/// Removes the file chunk with the specified chunk ID.
		/// </summary>
		/// <param name="chunkId">The ID of the chunk to remove.</param>
		/// <returns>True if the operation succeeded, otherwise false.</returns>
		private bool RemoveFileChunk(FourCC chunkId)
		{
			if (mObjectNode == null || (mObjectNode.NonVisualChunks == null) || (chunkId == null))
				return false;

			try
			{
				// Only the first matching chunk is removed; the break is needed because the list
				// is changed while it is being enumerated. Returns true even when no chunk
				// matched.
				foreach (FileChunk chunk in mObjectNode.NonVisualChunks)
				{
					if (chunk.ChunkID == chunkId)
					{
						mObjectNode.NonVisualChunks.Remove(chunk);
						break;
					}
				}
				return true;
			}
			catch (Exception e)
			{
				Logging.Log(this, "RemoveFileChunk", e.ToString(), LoggingType.Error);
			}

			return false;
		}

		/// <summary>
		/// Adds the specified file chunk.
		/// </summary>
		/// <param name="chunk">The chunk to add.</param>
		/// <param name="add">Indicates whether or not we are to add new chunks if not specified.</param>
		/// <param name="replace">Indicates whether or not we are to replace existing chunks.</param>
		/// <returns>True if the operation succeeded, otherwise false.</returns>
		private bool SetFileChunk(FileChunk chunk, bool add, bool replace)
		{
			if (mObjectNode == null || (mObjectNode.NonVisualChunks == null) || (chunk == null))
				return false;

			try
			{
				bool replaced = false;
				if (replace)
				{
					// Overwrites the data of the first chunk with the same ID in place, so that
					// chunk keeps its position in the list.
					foreach (FileChunk fileChunk in mObjectNode.NonVisualChunks)
					{
						if (fileChunk.ChunkID == chunk.ChunkID)
						{
							fileChunk.ChunkData = chunk.ChunkData;
							replaced = true;
							break;

						}
					}
				}
				if (add)
				{
					// Amounts to "nothing was overwritten". add without replace always appends;
					// add with replace appends only if no ID matched; replace without add never
					// appends.
					if ((replace && !replaced) || (!replace))
						mObjectNode.NonVisualChunks.Add(chunk);
				}
				return true;
			}
			catch (Exception e)
			{
				// Logged under the name AddFileChunk.
				Logging.Log(this, "AddFileChunk", e.ToString(), LoggingType.Error);
			}

			return false;
		}

		/// <summary>
		/// Fixes any duplicated chunks on the node.
		/// </summary>
		private void FixDuplicatedChunks()
		{
			if (mObjectNode == null || (mObjectNode.NonVisualChunks == null))
				return;

			try
			{
				// IDs already reported as duplicated, so each duplicated ID prompts only once.
				BaseList<FourCC> previewChunks = new BaseList<FourCC>(mObjectNode.NonVisualChunks.Count);
				// Removal is deferred until after the loop, because removing while enumerating
				// NonVisualChunks would break the enumeration.
				FileChunkList removeChunks = new FileChunkList();		// Removed after iterating over the object's chunks
				foreach (FileChunk chunk in mObjectNode.NonVisualChunks)
				{
					if (!previewChunks.Contains(chunk.ChunkID))
					{
						// Counts every chunk with this ID. For example, with the order A, B, A, A,
						// the first A counts 3 and prompts once.
						int count = 0;
						foreach (FileChunk fileChunk in mObjectNode.NonVisualChunks)
						{
							if (chunk.ChunkID == fileChunk.ChunkID)
								count++;
						}
						if (count > 1)
						{
							previewChunks.Add(chunk.ChunkID);
							// Answering No leaves all copies in place; since the ID is already
							// recorded, later copies do not prompt again.
							if (MessageBox.Show(string.Format(ResourceHelper.GetString("ChunkEdit.FixDuplicateChunks"), count, chunk.ChunkID), this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
							{
								// Keeps the first occurrence and marks the second one onward; with
								// A, B, A, A, the second and third A are removed.
								count = 0;
								foreach (FileChunk fileChunk in mObjectNode.NonVisualChunks)
								{
									if (chunk.ChunkID == fileChunk.ChunkID)
									{
										count++;
										if (count > 1)
											removeChunks.Add(fileChunk);
									}
								}
							}
						}
					}
				}

				foreach (FileChunk fileChunk in removeChunks)
					mObjectNode.NonVisualChunks.Remove(fileChunk);
			}
			catch (Exception e)
			{
				// On an exception, the queued removals in the loop below may not all run.
				Logging.Log(this, "FixDuplicatedChunks", e.ToString(), LoggingType.Error);
			}
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChunkEditDialog));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this.mPreviewGroup = new System.Windows.Forms.Panel();
            this.mPreview = new Brivelin.Preview.BrivelinPreview();
            this.mExtendsGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this.mZExtendsEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.mYExtendsEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.mXExtendsEditor = new Brivelin.CyGUI.Controls.NumericEditor();
            this.mObjectPathLabel = new Brivelin.CyGUI.Controls.PathLabel();
            this.mPreviewLabel = new System.Windows.Forms.Label();
            this.mXLabel = new System.Windows.Forms.Label();
            this.mYLabel = new System.Windows.Forms.Label();
            this.mZLabel = new System.Windows.Forms.Label();
            this.mCenterViewButton = new Infragistics.Win.Misc.UltraButton();
            this.mZRotateButton = new Infragistics.Win.Misc.UltraButton();
            this.mXYRotateButton = new Infragistics.Win.Misc.UltraButton();
            this.mDataPage = new System.Windows.Forms.Panel();
            this.mPageLabel = new System.Windows.Forms.Label();
            this.mDataComboBox = new System.Windows.Forms.ComboBox();
            this.mOperationComboBox = new System.Windows.Forms.ComboBox();
            this.mOperationLabel = new System.Windows.Forms.Label();
            this.mPageEditLabel = new System.Windows.Forms.Label();
            this.mPageDescLabel = new System.Windows.Forms.Label();
            this.mTransformControlGroup = new System.Windows.Forms.GroupBox();
            this.mToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.mPreviewGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.mExtendsGroup)).BeginInit();
            this.mExtendsGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.mZExtendsEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.mYExtendsEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.mXExtendsEditor)).BeginInit();
            this.SuspendLayout();
            // 
            // mPreviewGroup
            // 
            resources.ApplyResources(this.mPreviewGroup, "mPreviewGroup");
            this.mPreviewGroup.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.mPreviewGroup.Controls.Add(this.mPreview);
            this.mPreviewGroup.Name = "mPreviewGroup";
            // 
            // mPreview
            // 
            this.mPreview.AllowDrop = true;
            this.mPreview.BackgroundBottomColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(127)))), ((int)(((byte)(255)))), ((int)(((byte)(127)))));
            this.mPreview.BackgroundColor = System.Drawing.Color.FromArgb(((int)(((byte)(236)))), ((int)(((byte)(233)))), ((int)(((byte)(216)))));
            this.mPreview.BackgroundHighColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(127)))), ((int)(((byte)(127)))), ((int)(((byte)(255)))));
            this.mPreview.BackgroundLowColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(102)))), ((int)(((byte)(0)))));
            this.mPreview.BackgroundMode = Brivelin.MeltaBex.Public.BackgroundMode.SingleColor;
            this.mPreview.BackgroundTopColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(102)))));
            this.mPreview.BackpicURL = "";
            this.mPreview.CurrentObject = null;
            this.mPreview.DisplayMode = Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured;
            resources.ApplyResources(this.mPreview, "mPreview");
            this.mPreview.DrawSnapGhost = true;
            this.mPreview.FixedLineColor = System.Drawing.Color.Black;
            this.mPreview.FixedLines = false;
            this.mPreview.InternalLightsOn = true;
            this.mPreview.MeasurementFactor = 1;
            this.mPreview.MeasurementLabel = "Meters";
            this.mPreview.MeasurementsVisible = true;
            this.mPreview.MenuEnabled = true;
            this.mPreview.Name = "mPreview";
            this.mPreview.ObjectBasePath = "";
            this.mPreview.ObjectsLightsOn = false;
            this.mPreview.ObjectURL = "";
            this.mPreview.Ortho = false;
            this.mPreview.PhiPsiLocked = false;
            this.mPreview.PickRadius = 7.5F;
            this.mPreview.RayAntialias = Brivelin.Preview.AntialiasMode.None;
            this.mPreview.ShowFaceNormals = false;
            this.mPreview.ShowVertexNormals = false;
            this.mPreview.SnapEditing = false;
            this.mPreview.SnapEnabled = true;
            this.mPreview.SnapPointColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(127)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.mPreview.SnapPointHighlightColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(0)))));
            this.mPreview.SnapPointRadius = 16;
            this.mPreview.SnapPointsVisible = false;
            this.mPreview.SnapPointTransparency = 0.25F;
            this.mPreview.SnapRadius = 0.3;
            this.mPreview.SnapsOn = Brivelin.MeltaBex.Public.SnapFlags.Grid;
            this.mPreview.TextureBasePath = "";
            this.mPreview.UIEnabled = true;
            this.mPreview.Zoom = 100;
            // 
            // mExtendsGroup
            // 
            resources.ApplyResources(this.mExtendsGroup, "mExtendsGroup");
            this.mExtendsGroup.BackColorInternal = System.Drawing.Color.Transparent;
            this.mExtendsGroup.Controls.Add(this.mZExtendsEditor);
            this.mExtendsGroup.Controls.Add(this.mYExtendsEditor);
            this.mExtendsGroup.Controls.Add(this.mXExtendsEditor);
            this.mExtendsGroup.Controls.Add(this.mObjectPathLabel);
            this.mExtendsGroup.Controls.Add(this.mPreviewLabel);
            this.mExtendsGroup.Controls.Add(this.mXLabel);
            this.mExtendsGroup.Controls.Add(this.mYLabel);
            this.mExtendsGroup.Controls.Add(this.mZLabel);
            this.mExtendsGroup.Controls.Add(this.mCenterViewButton);
            this.mExtendsGroup.Controls.Add(this.mZRotateButton);
            this.mExtendsGroup.Controls.Add(this.mXYRotateButton);
            this.mExtendsGroup.Name = "mExtendsGroup";
            // 
            // mZExtendsEditor
            // 
            this.mZExtendsEditor.BackColor = System.Drawing.Color.Transparent;
            this.mZExtendsEditor.Editable = false;
            this.mZExtendsEditor.LabelWidth = 24;
            resources.ApplyResources(this.mZExtendsEditor, "mZExtendsEditor");
            this.mZExtendsEditor.Name = "mZExtendsEditor";
            this.mZExtendsEditor.Value = 1;
            this.mZExtendsEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // mYExtendsEditor
            // 
            this.mYExtendsEditor.BackColor = System.Drawing.Color.Transparent;
            this.mYExtendsEditor.Editable = false;
            this.mYExtendsEditor.LabelWidth = 24;
            resources.ApplyResources(this.mYExtendsEditor, "mYExtendsEditor");
            this.mYExtendsEditor.Name = "mYExtendsEditor";
            this.mYExtendsEditor.Value = 1;
            this.mYExtendsEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // mXExtendsEditor
            // 
            this.mXExtendsEditor.BackColor = System.Drawing.Color.Transparent;
            this.mXExtendsEditor.Editable = false;
            this.mXExtendsEditor.LabelWidth = 24;
            resources.ApplyResources(this.mXExtendsEditor, "mXExtendsEditor");
            this.mXExtendsEditor.Name = "mXExtendsEditor";
            this.mXExtendsEditor.Value = 1;
            this.mXExtendsEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // mObjectPathLabel
            // 
            this.mObjectPathLabel.BackColor = System.Drawing.Color.Transparent;
            this.mObjectPathLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.mObjectPathLabel, "mObjectPathLabel");
            this.mObjectPathLabel.Name = "mObjectPathLabel";
            // 
            // mPreviewLabel
            // 
            this.mPreviewLabel.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.mPreviewLabel, "mPreviewLabel");
            this.mPreviewLabel.Name = "mPreviewLabel";
            // 
            // mXLabel
            // 
            this.mXLabel.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.mXLabel, "mXLabel");
            this.mXLabel.Name = "mXLabel";
            // 
            // mYLabel
            // 
            this.mYLabel.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.mYLabel, "mYLabel");
            this.mYLabel.Name = "mYLabel";
            // 
            // mZLabel
            // 
            this.mZLabel.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.mZLabel, "mZLabel");
            this.mZLabel.Name = "mZLabel";
            // 
            // mCenterViewButton
            // 
            appearance1.Image = ((object)(resources.GetObject("mCenterViewButton.Appearance")));
            this.mCenterViewButton.Appearance = appearance1;
            resources.ApplyResources(this.mCenterViewButton, "mCenterViewButton");
            this.mCenterViewButton.ImageSize = new System.Drawing.Size(32, 32);
            this.mCenterViewButton.Name = "mCenterViewButton";
            this.mToolTip.SetToolTip(this.mCenterViewButton, resources.GetString("mCenterViewButton.ToolTip"));
            this.mCenterViewButton.Click += new System.EventHandler(this.CenterViewClicked);
            // 
            // mZRotateButton
            // 
            appearance2.Image = ((object)(resources.GetObject("mZRotateButton.Appearance")));
            this.mZRotateButton.Appearance = appearance2;
            resources.ApplyResources(this.mZRotateButton, "mZRotateButton");
            this.mZRotateButton.ImageSize = new System.Drawing.Size(32, 32);
            this.mZRotateButton.Name = "mZRotateButton";
            this.mToolTip.SetToolTip(this.mZRotateButton, resources.GetString("mZRotateButton.ToolTip"));
            this.mZRotateButton.Click += new System.EventHandler(this.ZRotateButtonClicked);
            // 
            // mXYRotateButton
            // 
            resources.ApplyResources(this.mXYRotateButton, "mXYRotateButton");
            this.mXYRotateButton.Name = "mXYRotateButton";
            this.mXYRotateButton.Click += new System.EventHandler(this.XYRotateButtonClicked);
            // 
            // mDataPage
            // 
            resources.ApplyResources(this.mDataPage, "mDataPage");
            this.mDataPage.Name = "mDataPage";
            // 
            // mPageLabel
            // 
            resources.ApplyResources(this.mPageLabel, "mPageLabel");
            this.mPageLabel.Name = "mPageLabel";
            // 
            // mDataComboBox
            // 
            resources.ApplyResources(this.mDataComboBox, "mDataComboBox");
            this.mDataComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.mDataComboBox.Name = "mDataComboBox";
            this.mDataComboBox.SelectedIndexChanged += new System.EventHandler(this.SelectionChanged);
            // 
            // mOperationComboBox
            // 
            resources.ApplyResources(this.mOperationComboBox, "mOperationComboBox");
            this.mOperationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.mOperationComboBox.Name = "mOperationComboBox";
            this.mOperationComboBox.SelectedIndexChanged += new System.EventHandler(this.OperationChanged);
            // 
            // mOperationLabel
            // 
            resources.ApplyResources(this.mOperationLabel, "mOperationLabel");
            this.mOperationLabel.Name = "mOperationLabel";
            // 
            // mPageEditLabel
            // 
            resources.ApplyResources(this.mPageEditLabel, "mPageEditLabel");
            this.mPageEditLabel.Name = "mPageEditLabel";
            // 
            // mPageDescLabel
            // 
            resources.ApplyResources(this.mPageDescLabel, "mPageDescLabel");
            this.mPageDescLabel.Name = "mPageDescLabel";
            // 
            // mTransformControlGroup
            // 
            resources.ApplyResources(this.mTransformControlGroup, "mTransformControlGroup");
            this.mTransformControlGroup.Name = "mTransformControlGroup";
            this.mTransformControlGroup.TabStop = false;
            // 
            // ChunkEditDialog
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.mTransformControlGroup);
            this.Controls.Add(this.mPageDescLabel);
            this.Controls.Add(this.mPageEditLabel);
            this.Controls.Add(this.mOperationLabel);
            this.Controls.Add(this.mOperationComboBox);
            this.Controls.Add(this.mDataComboBox);
            this.Controls.Add(this.mPageLabel);
            this.Controls.Add(this.mDataPage);
            this.Controls.Add(this.mExtendsGroup);
            this.Controls.Add(this.mPreviewGroup);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.Name = "ChunkEditDialog";
            this.Controls.SetChildIndex(this.mPreviewGroup, 0);
            this.Controls.SetChildIndex(this.mExtendsGroup, 0);
            this.Controls.SetChildIndex(this.mDataPage, 0);
            this.Controls.SetChildIndex(this.mPageLabel, 0);
            this.Controls.SetChildIndex(this.mDataComboBox, 0);
            this.Controls.SetChildIndex(this.mOperationComboBox, 0);
            this.Controls.SetChildIndex(this.mOperationLabel, 0);
            this.Controls.SetChildIndex(this.mPageEditLabel, 0);
            this.Controls.SetChildIndex(this.mPageDescLabel, 0);
            this.Controls.SetChildIndex(this.mTransformControlGroup, 0);
            this.mPreviewGroup.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.mExtendsGroup)).EndInit();
            this.mExtendsGroup.ResumeLayout(false);
            this.mExtendsGroup.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.mZExtendsEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.mYExtendsEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.mXExtendsEditor)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
		#endregion

		/// <summary>
		/// Runs the same ShowAll call as OnInitDialog, fitting the view again after the user has
		/// moved it.
		/// </summary>
		private void CenterViewClicked(object sender, System.EventArgs e)
		{
			this.mPreview.ShowAll();
		}

		/// <summary>
		///  Rotates the model 90 degrees around the Z axis.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void ZRotateButtonClicked(object sender, System.EventArgs e)
		{
			if (this.mObjectNode != null)
			{
				// A quarter turn applied through the node's TransformControl; it is written into
				// the geometry only when OK is pressed.
				this.mObjectNode.TransformControl.RotateZ(Math.PI / 2.0);			// Rotate the object 90 degrees on the Z axis
				mPreview.Refresh();
			}
		}

		/// <summary>
		/// This rotates about the same Z axis as ZRotateButtonClicked but in the opposite
		/// direction, so one press of each returns the object to its previous orientation.
		/// </summary>
		private void XYRotateButtonClicked(object sender, System.EventArgs e)
		{
			if (this.mObjectNode != null)
			{
				this.mObjectNode.TransformControl.RotateZ(-(Math.PI / 2.0));			// Rotate the object -90 degrees on the Z axis
				mPreview.Refresh();
			}
		}
	}
}
