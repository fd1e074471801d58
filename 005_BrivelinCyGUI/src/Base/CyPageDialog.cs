/*
 * Shows a tree of dialog pages in a modal form and moves data between the caller's objects and
 * those pages. Each ShowDialog overload follows the same steps: it obtains dialog data by cloning
 * or by calling PreparePageDialog, and providers add their pages. It then links the data objects
 * to one another through DialogDataObjects, runs page initialization, shows the form, and on OK
 * copies or applies the edited data back before it tells the pages the dialog has finished. The
 * Apply, Default, Options, Preview and Preset buttons each walk the page tree. Four
 * PageEventHandlingType fields decide which pages a button reaches. The options and preview tool
 * windows are created on first use and dropped again when they close.
 */
using System;
using System.Collections;
using System.Drawing;
using System.ComponentModel;


using System.Security.Permissions;

using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.Preview;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Fields such as btnApply, previewWindow, optionsWindow, initDialogEventArgs and
	/// finishDialogEventArgs are not declared here, so they are inherited from CyBaseDialog or
	/// above.
	/// </summary>
	public class CyPageDialog : CyBaseDialog
	{
		/// <summary> 
		/// Erforderliche Designervariable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Each field sets the scope of one button family: which page or pages receive the call.
		/// Defaults drives the Default button, data drives Apply, preset drives the preset buttons
		/// and also the Options button, and preview drives the preview window. Apply starts at
		/// EachDataObjectOnce, so it reaches every distinct data object once, while the others
		/// start with only the selected page.
		/// </summary>
		private PageEventHandlingType defaultsEventHandling = PageEventHandlingType.SelectedPageDataObject;
		private PageEventHandlingType dataEventHandling = PageEventHandlingType.EachDataObjectOnce;
		private PageEventHandlingType presetEventHandling = PageEventHandlingType.SelectedPageDataObject;
		private PageEventHandlingType previewEventHandling = PageEventHandlingType.SelectedPageDataObject;

		/// <summary>
		/// Delegates to the flag constructor with DialogCreateFlags.None, so both constructors end
		/// up wiring the same handlers.
		/// </summary>
		public CyPageDialog() : this( DialogCreateFlags.None )
		{
		}

		/// <summary>
		/// A button is checked for null before it is wired, so the constructor still succeeds when
		/// the base has not created that button for the given flags.
		/// </summary>
		public CyPageDialog( DialogCreateFlags createFlags ) : base( createFlags )
		{
			// Erforderlich für die Windows Form-Designerunterstützung.
			InitializeComponent();

			if (btnApply != null)
				btnApply.Click += new EventHandler(this.OnInitializePageDialog);

			if (btnDefault != null)
				btnDefault.Click += new EventHandler(this.OnInitializePageDialogDefaults);

			if (btnOptions != null)
				btnOptions.Click += new EventHandler(this.btnOptions_Click);

			if (btnPreview3D != null)
				btnPreview3D.Click += new EventHandler(this.btnPreview3D_Click);
			
			if (btnPresetNew != null)
				btnPresetNew.Click += new EventHandler(btnPresetNew_Click);
			
			if (btnPresetOpen != null)
				btnPresetOpen.Click += new EventHandler(btnPresetOpen_Click);
			
			if (btnPresetSave != null)
				btnPresetSave.Click += new EventHandler(btnPresetSave_Click);

			// Routes the dialog's FinishingDialog event to every page in the tree through
			// OnFinishDialog.
			this.FinishingDialog += new CyFinishDialogEventHandler( this.OnFinishDialog );
		}

		/// <summary>
		/// Die verwendeten Ressourcen bereinigen.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Managed cleanup runs only when disposing is true. Each handler is removed with a
			// freshly created delegate, which still matches the one added in the constructor
			// because delegates compare equal when target and method are the same.
			if ( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}

				if (btnApply != null)
					btnApply.Click -= new EventHandler(this.OnInitializePageDialog);

				if (btnDefault != null)
					btnDefault.Click -= new EventHandler(this.OnInitializePageDialogDefaults);

				if (btnOptions != null)
					btnOptions.Click -= new EventHandler(this.btnOptions_Click);

				if (btnPreview3D != null)
					btnPreview3D.Click -= new EventHandler(this.btnPreview3D_Click);

				if (btnPresetNew != null)
					btnPresetNew.Click -= new EventHandler(btnPresetNew_Click);
			
				if (btnPresetOpen != null)
					btnPresetOpen.Click -= new EventHandler(btnPresetOpen_Click);
			
				if (btnPresetSave != null)
					btnPresetSave.Click -= new EventHandler(btnPresetSave_Click);

				FinishingDialog -= new CyFinishDialogEventHandler( this.OnFinishDialog );
			}
			// The base class is disposed last, after this class has released its own handlers.
			base.Dispose( disposing );
		}

		/// <summary>
		/// Returns null at this level. Every ShowDialog overload and every button handler reads
		/// PageNodes and SelectedPageNode through this property, so a working dialog needs it to
		/// return a real container.
		/// </summary>
		public virtual CyDialogPageContainer PageContainer 
		{ 
			get { return null; }
		}

		/// <summary>
		/// The handlers read these scope fields each time they are invoked, so a value set while
		/// the dialog is open applies from the next click on.
		/// </summary>
		public PageEventHandlingType DataEventHandling
		{
			get { return dataEventHandling; }
			set { dataEventHandling = value; }
		}

		public PageEventHandlingType DefaultsEventHandling
		{
			get { return defaultsEventHandling; }
			set { defaultsEventHandling = value; }
		}

		public PageEventHandlingType PresetEventHandling
		{
			get { return presetEventHandling; }
			set { presetEventHandling = value; }
		}

		public PageEventHandlingType PreviewEventHandling
		{
			get { return previewEventHandling; }
			set { previewEventHandling = value; }
		}

		/// <summary>
		/// The explicit cast is needed because a bare null matches several ShowDialog overloads. It
		/// routes the call to the ICyDialogObject overload with page 0 preselected.
		/// </summary>
		public new DialogResult ShowDialog()
		{
			return ShowDialog(null, (ICyDialogObject)null, 0);
		}

		public new DialogResult ShowDialog(IWin32Window owner)
		{
			// Same routing as the parameterless form, but keeps the owner window for modality and
			// for the error message boxes.
			return ShowDialog(owner, (ICyDialogObject)null, 0);
		}

		public DialogResult ShowDialog(CyDialogData dataObject)
		{
			return ShowDialog(null, dataObject, 0);
		}

		public DialogResult ShowDialog(IWin32Window owner, CyDialogData dataObject)
		{
			return ShowDialog(owner, dataObject, 0);
		}

		/// <summary>
		/// Edits a clone of dataObject, so cancelling leaves the caller's object untouched; values
		/// reach the original only through CopyValuesFrom on OK. preselectPageNode is an index into
		/// the top-level page nodes.
		/// </summary>
		public DialogResult ShowDialog(IWin32Window owner, CyDialogData dataObject, int preselectPageNode)
		{
			CyDialogData clone = (CyDialogData)dataObject.Clone();
			
			// The title comes from the data first, and a non-null CustomizedDialogTitle then
			// overrides it.
			if (clone != null)
				Text = clone.DialogTitle;
			
			if (CustomizedDialogTitle != null)
				Text = CustomizedDialogTitle;
			
			if ( clone != null )
			{
				// The cloned data must supply its own pages. Data that is not an
				// ICyDialogPageProvider is rejected with an argument exception before any page is
				// built.
				ICyDialogPageProvider ip = clone as ICyDialogPageProvider;
				if ( ip == null )
					throw new BaseArgumentException(DebugMsgs.ShowDialog_InappropriateDataObject, "dataObject");
				// The pages are added at top level (null parent node), with this dialog as their
				// host.
				ip.AddDialogPages( new CyDialogPageArgs( this, null, true ) );
			}

			// With no pages the dialog reports the problem and returns Abort before any handler is
			// connected, so nothing needs to be undone.
			if (PageContainer.PageNodes.Count == 0)
			{
				DialogResult result = MessageBox.Show(owner, ResourceHelper.GetString("NoPages"), ResourceHelper.GetString("NoValidInputData"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return DialogResult.Abort;
			}

			// A single clone is still wrapped in a list, so pages always see DialogDataObjects as
			// a collection, here with one element.
			ArrayList al = new ArrayList(1);
			if ( clone != null )
			{
				al.Add( clone );
				clone.DialogDataObjects = al;
			}
			// The init args are kept in a field. The dialog-level OnInitDialog runs first, and
			// then every page node in the tree receives the same args.
			initDialogEventArgs = new CyInitDialogEventArgs( clone );
			OnInitDialog( initDialogEventArgs );

			foreach (CyPageNode node in PageContainer.PageNodes)
				ConnectDataRequestHandler( node, initDialogEventArgs );

			// Subscribes to DialogRequest on the data objects, so they can insert or remove pages
			// while the dialog is open (see OnDataRequest).
			AddDataRequestHandlers( initDialogEventArgs );

			// The finish args start as Cancel and are built from the same clone, so
			// RemoveDataRequestHandlers later unsubscribes exactly what was subscribed.
			finishDialogEventArgs = new CyFinishDialogEventArgs( clone, DialogResult.Cancel );

			// An out-of-range index falls back to the first page. With three top-level pages, an
			// index of 2 selects the third page, while 5 or -1 selects page 0.
			if (preselectPageNode >= 0 && preselectPageNode < PageContainer.PageNodes.Count)
				PageContainer.SelectedPageNode = PageContainer.PageNodes[preselectPageNode];
			else
				PageContainer.SelectedPageNode = PageContainer.PageNodes[0];
			
			// Blocks until the modal form closes. All page interaction happens inside this call.
			DialogResult rslt = base.ShowDialog( owner );

			// The cross-links between data objects are cleared as soon as the form closes, before
			// any data is copied back.
			if ( clone != null )
				clone.DialogDataObjects = null;

			if (rslt == DialogResult.OK)
			{
				// The edited clone is copied into the caller's object, which then raises its
				// update notification.
				dataObject.CopyValuesFrom( clone );
				dataObject.OnFireUpdateDialog();
			}		
	
			// Finishing runs first, then every page gets OnFinishedDialog, and only then are the
			// data request handlers removed. Pages therefore still have their data during both
			// notifications.
			FinishDialog();

			foreach (CyPageNode node in PageContainer.PageNodes)
				DisconnectDataRequestHandler( node, finishDialogEventArgs );

			RemoveDataRequestHandlers( finishDialogEventArgs );
			
			return rslt;
		}

		public DialogResult ShowDialog(IList dataObjects)
		{
			return ShowDialog((IWin32Window)null, dataObjects);
		}

		/// <summary>
		/// Edits several data objects at once. Each element must be a CyDialogData, because the
		/// foreach below casts every element to that type.
		/// </summary>
		public DialogResult ShowDialog(IWin32Window owner, IList dataObjects)
		{
			// A one-element list takes the single-object path, which gives it page preselection
			// and the page-provider check.
			if (dataObjects.Count == 1)
				return ShowDialog(owner, dataObjects[0] as CyDialogData);

			// The clones are stored in enumeration order, so cloneList[i] belongs to
			// dataObjects[i]. The copy-back on OK depends on this order.
			ArrayList cloneList = new ArrayList(dataObjects.Count);
			foreach (CyDialogData dataObject in dataObjects)
				cloneList.Add(dataObject.Clone());
			
			// The title is taken only from the first clone, and only when it implements
			// ICyDialogService; a non-null CustomizedDialogTitle still wins.
			if (cloneList[0] != null)
			{
				ICyDialogService ids = cloneList[0] as ICyDialogService;
				if (ids != null)
					Text = ids.DialogTitle;
			}

			if (CustomizedDialogTitle != null)
				Text = CustomizedDialogTitle;
			
			// Unlike the single-object path, a clone that is not a page provider is skipped
			// without error and contributes no pages.
			foreach (object dataObject in cloneList)
			{
				if (dataObject is ICyDialogPageProvider)
					(dataObject as ICyDialogPageProvider).AddDialogPages( new CyDialogPageArgs( this, null, true ) );
			}

			if (PageContainer.PageNodes.Count == 0)
			{
				DialogResult result = MessageBox.Show(owner, ResourceHelper.GetString("NoPages"), ResourceHelper.GetString("NoValidInputData"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return DialogResult.Abort;
			}
			
			// Every clone gets the same shared list as its DialogDataObjects, so each page can see
			// all the objects being edited together.
			foreach (object clone in cloneList)
				((CyDialogData)clone).DialogDataObjects = cloneList;

			initDialogEventArgs = new CyInitDialogEventArgs( cloneList );
			OnInitDialog( initDialogEventArgs );

			foreach (CyPageNode node in PageContainer.PageNodes)
				ConnectDataRequestHandler( node, initDialogEventArgs );

			AddDataRequestHandlers( initDialogEventArgs );

			finishDialogEventArgs = new CyFinishDialogEventArgs( cloneList, DialogResult.Cancel );

			// This path has no preselection parameter, so the first top-level page is always shown
			// first.
			PageContainer.SelectedPageNode = PageContainer.PageNodes[0];
			DialogResult rslt = base.ShowDialog( owner );

			foreach (object clone in cloneList)
				((CyDialogData)clone).DialogDataObjects = null;

			if (rslt == DialogResult.OK)
			{
				// Copies back by index. A slot whose original is not a CyDialogData is skipped,
				// and the clones still line up because both lists keep their original order.
				for (int idx = 0; idx < dataObjects.Count; idx++)
				{
					CyDialogData dataObject = dataObjects[idx] as CyDialogData;
					if (dataObject != null)
					{
						dataObject.CopyValuesFrom( cloneList[idx] as CyDialogData );
						dataObject.OnFireUpdateDialog();
					}
				}
			}		
	
			FinishDialog();

			foreach (CyPageNode node in PageContainer.PageNodes)
				DisconnectDataRequestHandler( node, finishDialogEventArgs );

			RemoveDataRequestHandlers( finishDialogEventArgs );
			
			return rslt;
		}

		public DialogResult ShowDialog(ICyDialogObject dialogObject)
		{
			return ShowDialog(null, dialogObject, 0);
		}

		public DialogResult ShowDialog(IWin32Window owner, ICyDialogObject dialogObject)
		{
			return ShowDialog(owner, dialogObject, 0);
		}

		/// <summary>
		/// Works directly on the data returned by PreparePageDialog; no cloning happens here. The
		/// dialog object receives this dialog through the page args and returns the data objects to
		/// edit.
		/// </summary>
		public DialogResult ShowDialog(IWin32Window owner, ICyDialogObject dialogObject, int preselectPageNode)
		{
			if (dialogObject != null)
				Text = dialogObject.DialogTitle;

			if (CustomizedDialogTitle != null)
				Text = CustomizedDialogTitle;

			IList dataList;
			if (dialogObject != null)
				dataList = dialogObject.PreparePageDialog( new CyDialogPageArgs( this, null, true ) );
			else
				throw new CyUtil.BaseArgumentException("The dialog object must not be null.", "dialogObject");

			// A null or empty data list is reported as NoDataObjects. This check comes before the
			// page count check, so it takes precedence when both fail.
			if (dataList == null || dataList.Count == 0)
			{
				DialogResult result = MessageBox.Show(owner, ResourceHelper.GetString("NoDataObjects"), ResourceHelper.GetString("NoValidInputData"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return DialogResult.Abort;
			}
			
			if (PageContainer.PageNodes.Count == 0)
			{
				DialogResult result = MessageBox.Show(owner, ResourceHelper.GetString("NoPages"), ResourceHelper.GetString("NoValidInputData"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return DialogResult.Abort;
			}

			// Each data object is linked to the whole returned list, just as the clones are in the
			// list overload.
			foreach (CyDialogData data in dataList)
				data.DialogDataObjects = dataList;

			initDialogEventArgs = new CyInitDialogEventArgs( dataList );
			OnInitDialog( initDialogEventArgs );

			foreach (CyPageNode node in PageContainer.PageNodes)
				ConnectDataRequestHandler( node, initDialogEventArgs );

			AddDataRequestHandlers( initDialogEventArgs );

			finishDialogEventArgs = new CyFinishDialogEventArgs( dataList, DialogResult.Cancel );

			if (preselectPageNode >= 0 && preselectPageNode < PageContainer.PageNodes.Count)
				PageContainer.SelectedPageNode = PageContainer.PageNodes[preselectPageNode];
			else
				PageContainer.SelectedPageNode = PageContainer.PageNodes[0];
			
			DialogResult rslt = base.ShowDialog( owner );

			// Only this overload writes the actual result into the finish args before the pages
			// are notified.
			finishDialogEventArgs.Result = rslt;

			foreach (CyDialogData data in dataList)
				data.DialogDataObjects = null;

			if (rslt == DialogResult.OK)
			{
				// The apply step is bracketed by InitializeUpdate and FinalizeUpdate, which
				// receive the same state flag. Update notifications are sent only when
				// ApplyDataToObject returns true, and they pass dialogObject as the source.
				bool updateState = dialogObject.InitializeUpdate();
				
				if ( dialogObject.ApplyDataToObject( dataList, null ) )
				{
					foreach (CyDialogData data in dataList)
						data.OnFireUpdateDialog( (object)dialogObject );
				}
				
				dialogObject.FinalizeUpdate( updateState );
			}		
	
			FinishDialog();

			foreach (CyPageNode node in PageContainer.PageNodes)
				DisconnectDataRequestHandler( node, finishDialogEventArgs );

			RemoveDataRequestHandlers( finishDialogEventArgs );

			return rslt;
		}

		public DialogResult ShowDialog(ICyDialogObject dialogObject, IList objectList)
		{
			return ShowDialog(null, dialogObject, objectList);
		}

		/// <summary>
		/// Edits a main dialog object together with a list of other objects, each of which becomes
		/// its own top-level page group.
		/// </summary>
		public DialogResult ShowDialog(IWin32Window owner, ICyDialogObject dialogObject, IList objectList)
		{
			// A CyDialogFellowObjectList requires a dialog object, and any other list type forbids
			// one. Both rules are enforced by throwing.
			if (objectList is CyDialogFellowObjectList)
			{
				if (dialogObject == null) throw new CyUtil.BaseArgumentException("The dialog object must not be null.", "dialogObject");
			}
			else
			{
				if (dialogObject != null) throw new CyUtil.BaseArgumentException("A dialog object must not be passed when the input object list is of generic type.", "dialogObject");
			}

			// A dialog object with an empty or null fellow list falls back to the plain
			// ICyDialogObject overload.
			if (dialogObject != null)
			{
				if (objectList == null || objectList.Count == 0)
					return ShowDialog(owner, dialogObject);
			}

			if (dialogObject != null)
				Text = dialogObject.DialogTitle;
			else
			{
				// Without a dialog object, the title comes from the first list entry when that
				// entry implements ICyDialogService.
				ICyDialogService ids = objectList[0] as ICyDialogService;
				if (ids != null)
					Text = ids.DialogTitle;
			}

			if (CustomizedDialogTitle != null)
				Text = CustomizedDialogTitle;
	
			IList datas = null;
			// dataLists runs parallel to objectList: slot i holds the data list returned for
			// objectList[i], or null when that entry is not an ICyDialogObject.
			ArrayList dataLists = new ArrayList(objectList.Count);
			if (dialogObject != null)
			{
				// The main object's pages are added here at top level, and its data list is
				// checked before the fellow objects are processed.
				datas = dialogObject.PreparePageDialog( new CyDialogPageArgs( this, null, true ) );
				if (datas == null || datas.Count == 0)
				{
					DialogResult result = MessageBox.Show(owner, ResourceHelper.GetString("NoDataObjects"), ResourceHelper.GetString("NoValidInputData"), MessageBoxButtons.OK, MessageBoxIcon.Error);
					return DialogResult.Abort;
				}
			}
			
			foreach (object obj in objectList)
			{
				ICyDialogObject pageObject = obj as ICyDialogObject;
				if (pageObject != null)
				{
					// Each fellow object gets its own top-level DefaultDialogObjectPage node,
					// titled with its DialogTitle, and its pages are added beneath that node. For
					// objectList [A, x, B], where x is not a dialog object, dataLists becomes
					// [listA, null, listB] and two nodes are added.
					CyPageNode node = new CyPageNode( typeof(DefaultDialogObjectPage), null );
					node.Text = pageObject.DialogTitle;
					PageContainer.PageNodes.Add( node );
					dataLists.Add( pageObject.AddDialogPages( new CyDialogPageArgs( this, node, true ) ) );
				}
				else
					dataLists.Add( null );
			}

			// The count includes pages already added by the main object's PreparePageDialog, so
			// the NothingToEdit message appears only when neither the main object nor any fellow
			// object produced a page.
			if (PageContainer.PageNodes.Count == 0)
			{
				DialogResult result = MessageBox.Show(owner, ResourceHelper.GetString("NothingToEdit"), ResourceHelper.GetString("NoValidInputData"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return DialogResult.Abort;
			}

			// The main data share one list, and each fellow's data share only their own list, so
			// DialogDataObjects never mixes the data of different objects.
			if (datas != null)
			{
				foreach (CyDialogData data in datas)
				if (data != null)
					data.DialogDataObjects = datas;
			}

			foreach (IList list in dataLists)
			{
				if (list == null)
					continue;

				foreach (CyDialogData data in list)
					if (data != null)
						data.DialogDataObjects = list;
			}

			// Both the args for init and the args for finish carry datas and dataLists, so page
			// init and handler subscription cover the main data and the data of every fellow
			// object.
			initDialogEventArgs = new CyInitDialogEventArgs( datas, dataLists );
			OnInitDialog( initDialogEventArgs );

			foreach (CyPageNode node in PageContainer.PageNodes)
				ConnectDataRequestHandler( node, initDialogEventArgs );

			AddDataRequestHandlers( initDialogEventArgs );

			finishDialogEventArgs = new CyFinishDialogEventArgs( datas, dataLists, DialogResult.Cancel );

			PageContainer.SelectedPageNode = PageContainer.PageNodes[0];
			DialogResult rslt = base.ShowDialog( owner );

			// Null entries are skipped here, as they were when the links were set, and the links
			// of the main data and of each fellow list are cleared.
			if (datas != null)
			{
				foreach (CyDialogData data in datas)
				if (data != null)
					data.DialogDataObjects = null;
			}

			foreach (IList list in dataLists)
			{
				if (list == null)
					continue;

				foreach (CyDialogData data in list)
					if (data != null)
						data.DialogDataObjects = null;
			}

			if (rslt == DialogResult.OK)
			{
				// The main object is updated first, then each fellow object in list order.
				if (dialogObject != null)
				{
					bool updateState = dialogObject.InitializeUpdate();
					
					if ( dialogObject.ApplyDataToObject( datas, null ) )
					{
						foreach (CyDialogData data in datas)
							data.OnFireUpdateDialog( (object)dialogObject );
					}

					dialogObject.FinalizeUpdate( updateState );
				}
				
				// The index i pairs each fellow object with its own data list in dataLists[i].
				// Entries that are not ICyDialogObject are skipped, and their null slots are never
				// read.
				for (int idx = 0; idx < objectList.Count; idx++)
				{
					ICyDialogObject tmpObj = objectList[idx] as ICyDialogObject;
					if (tmpObj != null)
					{
						bool updateState = tmpObj.InitializeUpdate();
						
						if ( tmpObj.ApplyDataToObject( dataLists[idx] as IList, null ) )
						{
							IList list = dataLists[idx] as IList;
							if (list != null)
							{
								foreach (CyDialogData data in list)
									data.OnFireUpdateDialog( (object)tmpObj );
							}
						}

						tmpObj.FinalizeUpdate( updateState );
					}
				}
			}	
	
			FinishDialog();

			foreach (CyPageNode node in PageContainer.PageNodes)
				DisconnectDataRequestHandler( node, finishDialogEventArgs );

			RemoveDataRequestHandlers( finishDialogEventArgs );

			return rslt;
		}

		/// <summary>
		/// Runs only while the preview window exists. If the data chosen by previewEventHandling
		/// offers no preview, the window is closed; otherwise its provider is taken directly, or
		/// through an ICyDialogPreviewUpdater.
		/// </summary>
		internal virtual void SetSelectionChanged(CyDialogPage page, CyDialogPageContainer container, CyPageSelectionEventArgs e)
		{
			if (previewWindow != null)
			{
				CyDialogData data = GetDataObjectForEvents( page.PageNode, previewEventHandling );
				if (data == null || !(data is ICyDialogPreviewProvider || data is ICyDialogPreviewUpdater) )
				{
	                previewWindow.Close();
					return;
				}

				ICyDialogPreviewProvider dataProvider = null;
				if ( data is ICyDialogPreviewProvider )
					dataProvider = data as ICyDialogPreviewProvider;
				else if ( data is ICyDialogPreviewUpdater )
					dataProvider = (data as ICyDialogPreviewUpdater).PreviewProvider;
				
				if (dataProvider != null)
				{
					// Rebuilding happens only when the provider differs from the window's
					// DesignTimePreview, so switching between pages that share a provider does not
					// reinitialize the preview.
					if ( dataProvider != previewWindow.DesignTimePreview )
						AddPreviewProvider( dataProvider );
				}
			}
		}

		#region Page dialog initialization

		#region Util

		/// <summary>
		/// Applies only to pages whose DataObject.Parent is the given object, compared by
		/// reference, and recurses into every child whatever the match.
		/// </summary>
		static private void InitializePageDialogs(CyPageNode pageNode, object associatedDataObject)
		{
			if ( associatedDataObject == pageNode.DataObject.Parent )
				pageNode.DialogPage.ApplyDataToParent(false);

			foreach (CyPageNode childNode in pageNode.PageNodes)
				InitializePageDialogs(childNode, associatedDataObject);
		}

		/// <summary>
		/// A null list means every page in the subtree applies. Otherwise only the first page met
		/// for each DataObject applies, in depth-first order: with three pages sharing object D,
		/// only the first runs. A bare null argument resolves to this overload, because ArrayList
		/// is more specific than object.
		/// </summary>
		static private void InitializePageDialogs(CyPageNode pageNode, ArrayList processedDataObjects)
		{
			if (processedDataObjects != null)
			{
				if (!processedDataObjects.Contains(pageNode.DataObject))
				{
					pageNode.DialogPage.ApplyDataToParent(false);
					processedDataObjects.Add(pageNode.DataObject);
				}
			}
			else
				pageNode.DialogPage.ApplyDataToParent(false);

			foreach (CyPageNode childNode in pageNode.PageNodes)
				InitializePageDialogs(childNode, processedDataObjects);
		}
		#endregion

		/// <summary>
		/// Handles Apply. The selected page is processed first, and then pages copy their values to
		/// their parent data according to dataEventHandling. Any exception is logged and not
		/// rethrown, so the dialog stays open.
		/// </summary>
		private void OnInitializePageDialog(object sender, System.EventArgs e)
		{
			try
			{
				PageContainer.SelectedPageNode.DialogPage.Process();

				PageEventHandlingType pageEventHandling = dataEventHandling;
				switch (pageEventHandling)
				{
					case PageEventHandlingType.FirstPageDataObject:
						PageContainer.PageNodes[0].DialogPage.ApplyDataToParent(true);
						break;
					case PageEventHandlingType.FirstPageDataParent:
					{
						// In the walking cases, one page's IsDataObjectInitialized flag is saved
						// before the walk and restored after it. Whatever the walk does to that
						// flag is undone for that page, although other pages keep their changes.
						bool oldDataObjectInitialized = PageContainer.PageNodes[0].DialogPage.IsDataObjectInitialized;
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializePageDialogs(node, PageContainer.PageNodes[0].DialogPage.Data.Parent);
						PageContainer.PageNodes[0].DialogPage.IsDataObjectInitialized = oldDataObjectInitialized;
						break;
					}
					case PageEventHandlingType.SelectedPageDataObject:
						PageContainer.SelectedPageNode.DialogPage.ApplyDataToParent(true);
						break;
					case PageEventHandlingType.SelectedPageDataParent:
					{
						bool oldDataObjectInitialized = PageContainer.SelectedPageNode.DialogPage.IsDataObjectInitialized;
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializePageDialogs(node, PageContainer.SelectedPageNode.DialogPage.Data.Parent);
						PageContainer.SelectedPageNode.DialogPage.IsDataObjectInitialized = oldDataObjectInitialized;
						break;
					}
					case PageEventHandlingType.AllPages:
					{
						bool oldDataObjectInitialized = PageContainer.PageNodes[0].DialogPage.IsDataObjectInitialized;
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializePageDialogs(node, null);
						PageContainer.PageNodes[0].DialogPage.IsDataObjectInitialized = oldDataObjectInitialized;
						break;
					}
					case PageEventHandlingType.EachDataObjectOnce:
					{
						// The processed list is shared across all top-level nodes, so a data
						// object that appears under two branches is applied only once in the whole
						// tree.
						bool oldDataObjectInitialized = PageContainer.PageNodes[0].DialogPage.IsDataObjectInitialized;
						ArrayList processedDataObjects = new ArrayList();
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializePageDialogs(node, processedDataObjects);
						PageContainer.PageNodes[0].DialogPage.IsDataObjectInitialized = oldDataObjectInitialized;
						break;
					}
				}
			}
			catch (Exception ex)
			{
                Logging.Log(this, DebugMsgs.InitializeDialog, ex.Message, LoggingType.Error);
			}
		}

		#endregion

		#region Page dialog default initialization
		
		#region Util

		/// <summary>
		/// The same matching as InitializePageDialogs, but pages load defaults, and one args object
		/// is shared by every page in the walk.
		/// </summary>
		static private void InitializePageDialogsDefaults(CyPageNode pageNode, object associatedDataObject, CyDialogDefaultsEventArgs e)
		{
			if ( associatedDataObject == pageNode.DataObject.Parent )
				pageNode.DialogPage.GetDefaultsFromParent(e);

			foreach (CyPageNode childNode in pageNode.PageNodes)
				InitializePageDialogsDefaults(childNode, associatedDataObject, e);
		}

		/// <summary>
		/// Follows the null or processed-list rule of the Apply walk, here for loading defaults.
		/// </summary>
		static private void InitializePageDialogsDefaults(CyPageNode pageNode, ArrayList processedDataObjects, CyDialogDefaultsEventArgs e)
		{
			if (processedDataObjects != null)
			{
				if (!processedDataObjects.Contains(pageNode.DataObject))
				{
					pageNode.DialogPage.GetDefaultsFromParent(e);
					processedDataObjects.Add(pageNode.DataObject);
				}
			}
			else
				pageNode.DialogPage.GetDefaultsFromParent(e);

			foreach (CyPageNode childNode in pageNode.PageNodes)
				InitializePageDialogsDefaults(childNode, processedDataObjects, e);
		}
		#endregion

		/// <summary>
		/// Persistence is suppressed while pages load defaults. The finally block then writes any
		/// accumulated changes once, even if a page throws; the exception itself is not caught and
		/// propagates afterwards.
		/// </summary>
		private void OnInitializePageDialogDefaults(object sender, System.EventArgs e)
		{
			try
			{
				GlobalConfig.UserConfig.SuppressPersistence = true;

				// The args are built from the selected page in every scope, including the
				// first-page and all-page scopes.
				CyDialogDefaultsEventArgs dialogDefaultsArgs = new CyDialogDefaultsEventArgs( PageContainer.SelectedPageNode.DialogPage );
				PageEventHandlingType pageEventHandling = defaultsEventHandling;
				switch (pageEventHandling)
				{
					case PageEventHandlingType.FirstPageDataObject:
						PageContainer.PageNodes[0].DialogPage.GetDefaultsFromParent( dialogDefaultsArgs );
						break;
					case PageEventHandlingType.FirstPageDataParent:
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializePageDialogsDefaults(node, PageContainer.PageNodes[0].DialogPage.Data.Parent, dialogDefaultsArgs);
						break;
					case PageEventHandlingType.SelectedPageDataObject:
						PageContainer.SelectedPageNode.DialogPage.GetDefaultsFromParent( dialogDefaultsArgs );
						break;
					case PageEventHandlingType.SelectedPageDataParent:
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializePageDialogsDefaults(node, PageContainer.SelectedPageNode.DialogPage.Data.Parent, dialogDefaultsArgs);
						break;
					case PageEventHandlingType.AllPages:
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializePageDialogsDefaults(node, null, dialogDefaultsArgs);
						break;
					case PageEventHandlingType.EachDataObjectOnce:
					{
						ArrayList processedDataObjects = new ArrayList();
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializePageDialogsDefaults(node, processedDataObjects, dialogDefaultsArgs);
						break;
					}
				}
			}
			finally
			{
				GlobalConfig.UserConfig.SuppressPersistence = false;
				if ( GlobalConfig.UserConfig.HasUnpersistedChanges )
					GlobalConfig.UserConfig.PersistChanges();
			}
		}
		#endregion

		#region Options dialog processing
		#region Util

		/// <summary>
		/// These walkers are instance methods, unlike the other helpers, because they read the
		/// optionsWindow field.
		/// </summary>
		private void InitializeOptionsDialog(CyPageNode pageNode, object associatedDataObject)
		{
			if ( associatedDataObject == pageNode.DataObject.Parent )
				pageNode.DialogPage.InitializePropertyGridOptions(optionsWindow.PropertyGrid);

			foreach (CyPageNode childNode in pageNode.PageNodes)
				InitializeOptionsDialog(childNode, associatedDataObject);
		}

		private void InitializeOptionsDialog(CyPageNode pageNode, ArrayList processedDataObjects)
		{
			if (processedDataObjects != null)
			{
				if (!processedDataObjects.Contains(pageNode.DataObject))
				{
					pageNode.DialogPage.InitializePropertyGridOptions(optionsWindow.PropertyGrid);
					processedDataObjects.Add(pageNode.DataObject);
				}
			}
			else
				pageNode.DialogPage.InitializePropertyGridOptions(optionsWindow.PropertyGrid);

			foreach (CyPageNode childNode in pageNode.PageNodes)
				InitializeOptionsDialog(childNode, processedDataObjects);
		}
		#endregion

		/// <summary>
		/// Creates the options window on first use. The property grid is filled only when the
		/// window is not expanded, and Slide is called in both states.
		/// </summary>
		private void btnOptions_Click(object sender, System.EventArgs e)
		{
			if (optionsWindow == null)
			{
				optionsWindow = new OptionsToolWindow(this);				
				optionsWindow.SlideDirection = CySlideDialog.SlideDirectionType.Right;
				optionsWindow.OptionChanged += new OptionsEventHandler(optionsWindow_OptionChanged);
				optionsWindow.Closed += new EventHandler(OnOptionsWindowClosed);
			}

			if (!optionsWindow.IsExpanded)
			{
				// The options scope reads presetEventHandling, which matches how
				// SetPageSelectionChanged decides the Options button's visibility.
				PageEventHandlingType pageEventHandling = presetEventHandling;
				switch (pageEventHandling)
				{
					case PageEventHandlingType.FirstPageDataObject:
						PageContainer.PageNodes[0].DialogPage.InitializePropertyGridOptions(optionsWindow.PropertyGrid);
						break;
					case PageEventHandlingType.FirstPageDataParent:
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializeOptionsDialog(node, PageContainer.PageNodes[0].DialogPage.Data.Parent);
						break;
					case PageEventHandlingType.SelectedPageDataObject:
						PageContainer.SelectedPageNode.DialogPage.InitializePropertyGridOptions(optionsWindow.PropertyGrid);
						break;
					case PageEventHandlingType.SelectedPageDataParent:
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializeOptionsDialog(node, PageContainer.SelectedPageNode.DialogPage.Data.Parent);
						break;
					case PageEventHandlingType.AllPages:
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializeOptionsDialog(node, null);
						break;
					case PageEventHandlingType.EachDataObjectOnce:
					{
						ArrayList processedDataObjects = new ArrayList();
						foreach (CyPageNode node in PageContainer.PageNodes)
							InitializeOptionsDialog(node, processedDataObjects);
						break;
					}
				}
			}
			
			optionsWindow.Slide();
		}

		/// <summary>
		/// Unhooks the handlers and clears the field, so the next Options click builds a new
		/// window.
		/// </summary>
		private void OnOptionsWindowClosed(object sender, EventArgs e)
		{
			optionsWindow.OptionChanged -= new OptionsEventHandler(optionsWindow_OptionChanged);
			optionsWindow.Closed -= new EventHandler(OnOptionsWindowClosed);
			optionsWindow = null;
		}
		#endregion

		#region Preview window processing
		#region Util

		/// <summary>
		/// Points matching pages at the shared preview control, using the same parent matching as
		/// the other walkers.
		/// </summary>
		static private void InitializePreviewDialog(CyPageNode pageNode, object associatedDataObject, BrivelinPreview preview)
		{
			if ( associatedDataObject == pageNode.DataObject.Parent )
				pageNode.DialogPage.InitializePreview(preview);

			foreach (CyPageNode childNode in pageNode.PageNodes)
				InitializePreviewDialog(childNode, associatedDataObject, preview);
		}

		static private void InitializePreviewDialog(CyPageNode pageNode, ArrayList processedDataObjects, BrivelinPreview preview)
		{
			if (processedDataObjects != null)
			{
				if (!processedDataObjects.Contains(pageNode.DataObject))
				{
					pageNode.DialogPage.InitializePreview(preview);
					processedDataObjects.Add(pageNode.DataObject);
				}
			}
			else
				pageNode.DialogPage.InitializePreview(preview);

			foreach (CyPageNode childNode in pageNode.PageNodes)
				InitializePreviewDialog(childNode, processedDataObjects, preview);
		}

		/// <summary>
		/// Asks matching pages to set up their preview object. AddPreviewProvider calls this after
		/// InitializePreviewDialog so that the control exists first.
		/// </summary>
		static private void SetPreview3DAll(CyPageNode pageNode, object associatedDataObject)
		{
			if ( associatedDataObject == pageNode.DataObject.Parent )
                pageNode.DialogPage.InitializePreviewObject();

			foreach (CyPageNode childNode in pageNode.PageNodes)
				SetPreview3DAll(childNode, associatedDataObject);
		}

		static private void SetPreview3DAll(CyPageNode pageNode, ArrayList processedDataObjects)
		{
			if (processedDataObjects != null)
			{
				if (!processedDataObjects.Contains(pageNode.DataObject))
				{
                    pageNode.DialogPage.InitializePreviewObject();
					processedDataObjects.Add(pageNode.DataObject);
				}
			}
			else
                pageNode.DialogPage.InitializePreviewObject();

			foreach (CyPageNode childNode in pageNode.PageNodes)
				SetPreview3DAll(childNode, processedDataObjects);
		}

		/// <summary>
		/// Depth-first search that returns the first DataObject in the subtree that is a preview
		/// provider, checking a node before its children. It returns null when there is none.
		/// </summary>
		static private ICyDialogPreviewProvider GetDataProvider(CyPageNode pageNode)
		{
			if (pageNode.DataObject != null && pageNode.DataObject is ICyDialogPreviewProvider)
				return pageNode.DataObject as ICyDialogPreviewProvider;

			foreach (CyPageNode childNode in pageNode.PageNodes)
			{
				ICyDialogPreviewProvider dataProvider = GetDataProvider(childNode);
				if (dataProvider != null)
					return dataProvider;
			}

			return null;
		}

		/// <summary>
		/// Searches the top-level nodes in order and returns the first provider found, or null.
		/// </summary>
		private ICyDialogPreviewProvider GetDataProvider()
		{
			foreach (CyPageNode node in PageContainer.PageNodes)
			{
				ICyDialogPreviewProvider dataProvider = GetDataProvider(node);
				if (dataProvider != null)
					return dataProvider;
			}

			return null;
		}

		/// <summary>
		/// Collects distinct non-null data objects from the whole subtree into the caller's list.
		/// </summary>
		static private void GetPreview3DObjectAll(CyPageNode pageNode, IList dataObjectList)
		{
			if (pageNode.DataObject != null)
			{
				if (!dataObjectList.Contains( pageNode.DataObject ))
					dataObjectList.Add( pageNode.DataObject );
			}

			foreach (CyPageNode childNode in pageNode.PageNodes)
				GetPreview3DObjectAll(childNode, dataObjectList);
		}
		private IList GetDataObjectList()
		{
			ArrayList dataObjectList = new ArrayList();
			foreach (CyPageNode node in PageContainer.PageNodes)
                GetPreview3DObjectAll(node, dataObjectList);

			return dataObjectList;
		}

		#endregion

		/// <summary>
		/// The data object list is gathered before the pages are initialized. After the scoped
		/// walks, every data object that is an ICyDialogPreviewUpdater is given the provider,
		/// whatever the scope.
		/// </summary>
		private void AddPreviewProvider(ICyDialogPreviewProvider provider)
		{
			IList dataObjectList = GetDataObjectList();

			PageEventHandlingType pageEventHandling = previewEventHandling;
			switch (pageEventHandling)
			{
				case PageEventHandlingType.FirstPageDataObject:
					PageContainer.PageNodes[0].DialogPage.InitializePreview(previewWindow.PreviewControl);
					PageContainer.PageNodes[0].DialogPage.InitializePreviewObject();
					break;
				case PageEventHandlingType.FirstPageDataParent:
					foreach (CyPageNode node in PageContainer.PageNodes)
                    {
						InitializePreviewDialog(node, PageContainer.PageNodes[0].DialogPage.Data.Parent, previewWindow.PreviewControl);
						SetPreview3DAll(node, PageContainer.PageNodes[0].DialogPage.Data.Parent);
                    }
					break;
				case PageEventHandlingType.SelectedPageDataObject:
					PageContainer.SelectedPageNode.DialogPage.InitializePreview(previewWindow.PreviewControl);
					PageContainer.SelectedPageNode.DialogPage.InitializePreviewObject();
					break;
				case PageEventHandlingType.SelectedPageDataParent:
					foreach (CyPageNode node in PageContainer.PageNodes)
                    {
						InitializePreviewDialog(node, PageContainer.SelectedPageNode.DialogPage.Data.Parent, previewWindow.PreviewControl);
						SetPreview3DAll(node, PageContainer.SelectedPageNode.DialogPage.Data.Parent);
                    }
					break;
				case PageEventHandlingType.AllPages:
					foreach (CyPageNode node in PageContainer.PageNodes)
                    {
						InitializePreviewDialog(node, null, previewWindow.PreviewControl);
						SetPreview3DAll(node, null);
                    }
					break;
				case PageEventHandlingType.EachDataObjectOnce:
				{
					ArrayList processedDataObjects = new ArrayList();
					foreach (CyPageNode node in PageContainer.PageNodes)
						InitializePreviewDialog(node, processedDataObjects, previewWindow.PreviewControl);

					// The list is cleared between the two passes, because both passes need to
					// reach each data object once; otherwise the second pass would skip every
					// object.
					processedDataObjects.Clear();
					foreach (CyPageNode node in PageContainer.PageNodes)
						SetPreview3DAll(node, processedDataObjects);
					break;
				}
			}
			
			foreach (object dataObject in dataObjectList)
			{
				if (dataObject is ICyDialogPreviewUpdater)
					(dataObject as ICyDialogPreviewUpdater).PreviewProvider = provider;
			}
		}

		/// <summary>
		/// Creates the preview window on first use. The provider is attached only when the window
		/// is not expanded, and Slide is called in both states.
		/// </summary>
		private void btnPreview3D_Click(object sender, System.EventArgs e)
		{
			if (previewWindow == null)
			{
				previewWindow = new PreviewToolWindow(this);				
				previewWindow.SlideDirection = CySlideDialog.SlideDirectionType.Right;
				previewWindow.Closed += new EventHandler(OnPreviewWindowClosed);
			}

			if (!previewWindow.IsExpanded)
			{
				ICyDialogPreviewProvider provider = GetDataProvider();
				AddPreviewProvider(provider);
			}

			previewWindow.Slide();
		}
		/// <summary>
		/// Clears the field so the next click rebuilds the window, then detaches Preview3D from
		/// every provider in the tree.
		/// </summary>
		private void OnPreviewWindowClosed(object sender, EventArgs e)
		{
			previewWindow.Closed -= new EventHandler(OnPreviewWindowClosed);
			previewWindow = null;

			RemovePreviewBuilder();
		}
		private void RemovePreviewBuilder()
		{
			IList dataObjectList = GetDataObjectList();
			foreach (object dataObject in dataObjectList)
			{
				ICyDialogPreviewProvider preview3DObject = dataObject as ICyDialogPreviewProvider;
				if (preview3DObject != null)
					preview3DObject.Preview3D = null;
			}
		}
		#endregion

		#region Preset dialog processing
		
		#region Util

		/// <summary>
		/// New preset: matching pages reset through InitializePreset. The Open and Save walkers
		/// below follow the same matching pattern.
		/// </summary>
		static private void InitializePresetPageDialogs(CyPageNode pageNode, object associatedDataObject)
		{
			if ( associatedDataObject == pageNode.DataObject.Parent )
				pageNode.DialogPage.InitializePreset();

			foreach (CyPageNode childNode in pageNode.PageNodes)
				InitializePresetPageDialogs(childNode, associatedDataObject);
		}

		static private void InitializePresetPageDialogs(CyPageNode pageNode, ArrayList processedDataObjects)
		{
			if (processedDataObjects != null)
			{
				if (!processedDataObjects.Contains(pageNode.DataObject))
				{
					pageNode.DialogPage.InitializePreset();
					processedDataObjects.Add(pageNode.DataObject);
				}
			}
			else
				pageNode.DialogPage.InitializePreset();

			foreach (CyPageNode childNode in pageNode.PageNodes)
				InitializePresetPageDialogs(childNode, processedDataObjects);
		}

		/// <summary>
		/// Open preset: matching pages reload their default preset.
		/// </summary>
		static private void OpenPresetPageDialogs(CyPageNode pageNode, object associatedDataObject)
		{
			if ( associatedDataObject == pageNode.DataObject.Parent )
				pageNode.DialogPage.ReloadDefaultPreset();

			foreach (CyPageNode childNode in pageNode.PageNodes)
				OpenPresetPageDialogs(childNode, associatedDataObject);
		}

		static private void OpenPresetPageDialogs(CyPageNode pageNode, ArrayList processedDataObjects)
		{
			if (processedDataObjects != null)
			{
				if (!processedDataObjects.Contains(pageNode.DataObject))
				{
					pageNode.DialogPage.ReloadDefaultPreset();
					processedDataObjects.Add(pageNode.DataObject);
				}
			}
			else
				pageNode.DialogPage.ReloadDefaultPreset();

			foreach (CyPageNode childNode in pageNode.PageNodes)
				OpenPresetPageDialogs(childNode, processedDataObjects);
		}

		/// <summary>
		/// Save preset: matching pages store their current values as the default preset.
		/// </summary>
		static private void SavePresetPageDialogs(CyPageNode pageNode, object associatedDataObject)
		{
			if ( associatedDataObject == pageNode.DataObject.Parent )
				pageNode.DialogPage.SaveDefaultPreset();

			foreach (CyPageNode childNode in pageNode.PageNodes)
				SavePresetPageDialogs(childNode, associatedDataObject);
		}

		static private void SavePresetPageDialogs(CyPageNode pageNode, ArrayList processedDataObjects)
		{
			if (processedDataObjects != null)
			{
				if (!processedDataObjects.Contains(pageNode.DataObject))
				{
					pageNode.DialogPage.SaveDefaultPreset();
					processedDataObjects.Add(pageNode.DataObject);
				}
			}
			else
				pageNode.DialogPage.SaveDefaultPreset();

			foreach (CyPageNode childNode in pageNode.PageNodes)
				SavePresetPageDialogs(childNode, processedDataObjects);
		}
		#endregion
		/// <summary>
		/// Each preset button maps presetEventHandling to the matching walker. FirstPage and
		/// SelectedPage object scopes touch a single page, and the Parent scopes touch every page
		/// that shares that page's parent data.
		/// </summary>
		private void btnPresetNew_Click(object sender, System.EventArgs e)
		{
			PageEventHandlingType pageEventHandling = presetEventHandling;
			switch (pageEventHandling)
			{
				case PageEventHandlingType.FirstPageDataObject:
					PageContainer.PageNodes[0].DialogPage.InitializePreset();
					break;
				case PageEventHandlingType.FirstPageDataParent:
					foreach (CyPageNode node in PageContainer.PageNodes)
						InitializePresetPageDialogs(node, PageContainer.PageNodes[0].DialogPage.Data.Parent);
					break;
				case PageEventHandlingType.SelectedPageDataObject:
					PageContainer.SelectedPageNode.DialogPage.InitializePreset();
					break;
				case PageEventHandlingType.SelectedPageDataParent:
					foreach (CyPageNode node in PageContainer.PageNodes)
						InitializePresetPageDialogs(node, PageContainer.SelectedPageNode.DialogPage.Data.Parent);
					break;
				case PageEventHandlingType.AllPages:
					foreach (CyPageNode node in PageContainer.PageNodes)
						InitializePresetPageDialogs(node, null);
					break;
				case PageEventHandlingType.EachDataObjectOnce:
				{
					ArrayList processedDataObjects = new ArrayList();
					foreach (CyPageNode node in PageContainer.PageNodes)
						InitializePresetPageDialogs(node, processedDataObjects);
					break;
				}
			}
		}
		
		private void btnPresetOpen_Click(object sender, System.EventArgs e)
		{
			PageEventHandlingType pageEventHandling = presetEventHandling;
			switch (pageEventHandling)
			{
				case PageEventHandlingType.FirstPageDataObject:
					PageContainer.PageNodes[0].DialogPage.ReloadDefaultPreset();
					break;
				case PageEventHandlingType.FirstPageDataParent:
					foreach (CyPageNode node in PageContainer.PageNodes)
						OpenPresetPageDialogs(node, PageContainer.PageNodes[0].DialogPage.Data.Parent);
					break;
				case PageEventHandlingType.SelectedPageDataObject:
					PageContainer.SelectedPageNode.DialogPage.ReloadDefaultPreset();
					break;
				case PageEventHandlingType.SelectedPageDataParent:
					foreach (CyPageNode node in PageContainer.PageNodes)
						OpenPresetPageDialogs(node, PageContainer.SelectedPageNode.DialogPage.Data.Parent);
					break;
				case PageEventHandlingType.AllPages:
					foreach (CyPageNode node in PageContainer.PageNodes)
						OpenPresetPageDialogs(node, null);
					break;
				case PageEventHandlingType.EachDataObjectOnce:
				{
					ArrayList processedDataObjects = new ArrayList();
					foreach (CyPageNode node in PageContainer.PageNodes)
						OpenPresetPageDialogs(node, processedDataObjects);
					break;
				}
			}
		}
		
		private void btnPresetSave_Click(object sender, System.EventArgs e)
		{
			PageEventHandlingType pageEventHandling = presetEventHandling;
			switch (pageEventHandling)
			{
				case PageEventHandlingType.FirstPageDataObject:
					PageContainer.PageNodes[0].DialogPage.SaveDefaultPreset();
					break;
				case PageEventHandlingType.FirstPageDataParent:
					foreach (CyPageNode node in PageContainer.PageNodes)
						SavePresetPageDialogs(node, PageContainer.PageNodes[0].DialogPage.Data.Parent);
					break;
				case PageEventHandlingType.SelectedPageDataObject:
					PageContainer.SelectedPageNode.DialogPage.SaveDefaultPreset();
					break;
				case PageEventHandlingType.SelectedPageDataParent:
					foreach (CyPageNode node in PageContainer.PageNodes)
						SavePresetPageDialogs(node, PageContainer.SelectedPageNode.DialogPage.Data.Parent);
					break;
				case PageEventHandlingType.AllPages:
					foreach (CyPageNode node in PageContainer.PageNodes)
						SavePresetPageDialogs(node, null);
					break;
				case PageEventHandlingType.EachDataObjectOnce:
				{
					ArrayList processedDataObjects = new ArrayList();
					foreach (CyPageNode node in PageContainer.PageNodes)
						SavePresetPageDialogs(node, processedDataObjects);
					break;
				}
			}
		}
		#endregion

		#region Finish dialog processings
		#region Util

		/// <summary>
		/// Unlike the other walkers, this one applies no filter: every page in the subtree receives
		/// the finishing call.
		/// </summary>
		static private void SetFinishingAll(CyPageNode pageNode, CyFinishDialogEventArgs e)
		{
			pageNode.DialogPage.OnFinishingDialog(e);

			foreach (CyPageNode childNode in pageNode.PageNodes)
				SetFinishingAll(childNode, e);
		}

		#endregion

		/// <summary>
		/// Uses the stored finishDialogEventArgs, not e, so the pages get the args built by ShowDialog.
		/// </summary>
		private void OnFinishDialog(object sender, CyFinishDialogEventArgs e)
		{
			// The stored args are sent to each top-level node and all of its descendants.
			foreach (CyPageNode node in PageContainer.PageNodes)
				SetFinishingAll(node, finishDialogEventArgs);
		}
		#endregion

		#region Data management

		#region Util

		/// <summary>
		/// A page that implements ISupportPreInitialize and reports PreInitialized is not
		/// initialized again. Its children are still visited.
		/// </summary>
		static private void ConnectDataRequestHandler(CyPageNode pageNode, CyInitDialogEventArgs e)
		{
			ISupportPreInitialize preInitialize = pageNode.DialogPage as ISupportPreInitialize;
			if (preInitialize == null || !preInitialize.PreInitialized)
				pageNode.DialogPage.OnInitDialog( e );

			foreach (CyPageNode childNode in pageNode.PageNodes)
				ConnectDataRequestHandler(childNode, e);
		}
	
		/// <summary>
		/// Every page in the subtree gets OnFinishedDialog, including pages that skipped
		/// OnInitDialog.
		/// </summary>
		static private void DisconnectDataRequestHandler(CyPageNode pageNode, CyFinishDialogEventArgs e)
		{
			pageNode.DialogPage.OnFinishedDialog( e );

			foreach (CyPageNode childNode in pageNode.PageNodes)
				DisconnectDataRequestHandler(childNode, e);
		}

		/// <summary>
		/// Depth-first and stops at the first changed data; pages with null Data count as
		/// unchanged. For [A unchanged with child C changed, B], the recursion into A's children
		/// returns true, B then keeps it true, and the loop breaks.
		/// </summary>
		static private bool IsDataChanged(CyPageNodeCollection pageNodes)
		{
			bool result = false;

			foreach (CyPageNode node in pageNodes)
			{
				if (node.DialogPage.Data != null)
					result |= node.DialogPage.Data.Changed;

				if (result)
					break;

				result = IsDataChanged(node.PageNodes);
			}

			return result;
		}
		#endregion

		/// <summary>
		/// Subscribes OnDataRequest on the single data object, on each entry of the data list, and
		/// on each entry of every per-object list. Null slots in dataLists and null entries in them
		/// are skipped.
		/// </summary>
		private void AddDataRequestHandlers(CyInitDialogEventArgs e)
		{
			if (e.Data != null)
				e.Data.DialogRequest += new CyDialogRequestEventHandler(this.OnDataRequest);		

			if (e.DataList != null)
			{
				foreach (CyDialogData data in e.DataList)
				{
					if (data != null)
						data.DialogRequest += new CyDialogRequestEventHandler(this.OnDataRequest);
				}
			}

			if (e.DataLists != null)
			{
				foreach (object objList in e.DataLists)
				{
					IList list = objList as IList;
					if (list == null)
						continue;

					foreach (CyDialogData data in list)
					{
						if (data != null)
							data.DialogRequest += new CyDialogRequestEventHandler(this.OnDataRequest);
					}
				}
			}
		}

		/// <summary>
		/// Mirrors AddDataRequestHandlers. Each ShowDialog overload builds its finish args from the
		/// same objects as its init args, so the same set is unsubscribed.
		/// </summary>
		private void RemoveDataRequestHandlers(CyFinishDialogEventArgs e)
		{
			if (e.Data != null)
				e.Data.DialogRequest -= new CyDialogRequestEventHandler(this.OnDataRequest);		

			if (e.DataList != null)
			{
				foreach (CyDialogData data in e.DataList)
				{
					if (data != null)
						data.DialogRequest -= new CyDialogRequestEventHandler(this.OnDataRequest);
				}
			}

			if (e.DataLists != null)
			{
				foreach (object objList in e.DataLists)
				{
					IList list = objList as IList;
					if (list == null)
						continue;

					foreach (CyDialogData data in list)
					{
						if (data != null)
							data.DialogRequest -= new CyDialogRequestEventHandler(this.OnDataRequest);
					}
				}
			}
		}

		/// <summary>
		/// Requests without a page are ignored. The target collection is the top level unless the
		/// request names a parent node.
		/// </summary>
		private void OnDataRequest(object sender, CyDialogRequestEventArgs e)
		{
			if (e.DialogPage == null)
				return;

			CyPageNodeCollection pageNodes = PageContainer.PageNodes;
			if (e.ParentNode != null)
				pageNodes = e.ParentNode.PageNodes;

			switch (e.RequestType)
			{
				case DialogRequestType.InsertDialogPage:
					{
						// Inserts the page at the requested index within the target collection.
						CyPageNode pageNode = pageNodes.Add(e.DialogPage, e.PageIndex, null, null);
						break;
					}
				case DialogRequestType.RemoveDialogPage:
					{
						// If the page is not in the target collection, its own parent's children
						// are searched instead.
						if ( !pageNodes.Contains(e.DialogPage.PageNode) )
							pageNodes = e.DialogPage.PageNode.Parent.PageNodes;
						if ( pageNodes.Contains(e.DialogPage.PageNode) )
						{
							pageNodes.Remove(e.DialogPage.PageNode);
							// After removal the last remaining sibling is selected, not the
							// neighbour of the removed page. Removing P2 from [P1, P2, P3] selects
							// P3, and removing the only child selects the parent node.
							if (pageNodes.Count > 0)
								PageContainer.SelectedPageNode = pageNodes[pageNodes.Count - 1];
							else
								PageContainer.SelectedPageNode = pageNodes.Parent;
						}
						break;
					}
			}
		}
		#endregion
	
		#region UI-Update

		/// <summary>
		/// A null node falls back to the selected page, and null is returned when nothing is
		/// selected.
		/// </summary>
		private CyDialogData GetDataObjectForEvents(CyPageNode pageNode, PageEventHandlingType pageEventHandling)
		{
            if (pageNode == null)
            {
                pageNode = PageContainer.SelectedPageNode;
                if (pageNode == null)
                    return null;
            }

            switch (pageEventHandling)
            {
                // Both first-page scopes ignore the given node and use the first top-level page's
                // data. The other scopes use the given node's data, and an unknown value yields
                // null.
                case PageEventHandlingType.FirstPageDataObject:
                case PageEventHandlingType.FirstPageDataParent:
                    return PageContainer.PageNodes[0].DialogPage.Data;
                case PageEventHandlingType.SelectedPageDataObject:
                case PageEventHandlingType.SelectedPageDataParent:
                    return pageNode.DialogPage.Data;
                case PageEventHandlingType.AllPages:
                    return pageNode.DialogPage.Data;
                case PageEventHandlingType.EachDataObjectOnce:
                    return pageNode.DialogPage.Data;
            }

            return null;
		}
		
		/// <summary>
		/// Skipped while the form is hidden. Each button family asks for data with its own scope,
		/// so one page change can show the preset buttons and hide the preview button.
		/// </summary>
		internal override void SetPageSelectionChanged(CyDialogUpdateEventArgs e)
		{		
			if ( !Visible )
				return;

			CyDialogData dataObject = GetDataObjectForEvents(e.SelectedPageNode, presetEventHandling);
			
			// Options also shows when the dialog itself implements ICyDialogOptionsProvider, even
			// if the page data does not.
			if (btnOptions != null)
				btnOptions.Visible = (dataObject != null && (dataObject is ICyDialogOptionsProvider)) || 
									((this is ICyDialogOptionsProvider));
			if (btnPresetNew != null)
				btnPresetNew.Visible = dataObject != null && (dataObject is ICyDialogPresetProvider);

			if (btnPresetOpen != null)
				btnPresetOpen.Visible = dataObject != null && (dataObject is ICyDialogPresetProvider);

			if (btnPresetSave != null)
				btnPresetSave.Visible = dataObject != null && (dataObject is ICyDialogPresetProvider);

			dataObject = GetDataObjectForEvents(e.SelectedPageNode, defaultsEventHandling);

			if (btnDefault != null)
				btnDefault.Visible = dataObject != null && (dataObject is ICyDialogDefaultsProvider);
			
			dataObject = GetDataObjectForEvents(e.SelectedPageNode, previewEventHandling);
			
			if (btnPreview3D != null)
                btnPreview3D.Visible = dataObject != null && (dataObject is ICyDialogPreviewProvider);
				
			// Buttons are relocated after all visibility changes, so the layout reflects the final
			// set of visible buttons.
			RelocateDynamicButtons();

			if (SystemConfig.IsDwmCompositionEnabled)
				Refresh();
		}

		/// <summary>
		/// Apply is enabled only while some page's data reports Changed.
		/// </summary>
		internal override void UpdateButtonStates()
		{
			if (btnApply != null)
				btnApply.Enabled = IsDataChanged( PageContainer.PageNodes );
		}

		/// <summary>
		/// Moves focus to the selected page's initially focused control, and does nothing when no
		/// page or dialog page is present.
		/// </summary>
		internal override void ActivateInitialFocusedControl()
		{
			CyPageNode node = PageContainer.SelectedPageNode;
			if ( node != null )
			{
				if ( node.DialogPage != null )
					CyBaseDialog.ActivateInitiallyFocusedControl( node.DialogPage.InitiallyFocusedControl );
			}
		}

		#endregion

		/// <summary>
		/// Erforderliche Methode für die Designerunterstützung. 
		/// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CyPageDialog));
			this.AccessibleDescription = ((string)(resources.GetObject("$this.AccessibleDescription")));
			this.AccessibleName = ((string)(resources.GetObject("$this.AccessibleName")));
			this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
			this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
			this.Name = "CyPageDialog";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
			this.Text = resources.GetString("$this.Text");
		}
	}
}
