/*
 * Implements one page of a paged dialog as a WinForms user control. It ties the page's caption,
 * images, check state and child pages to a CyPageNode once one is assigned, and ties its editing
 * cycle to a CyDialogData object set through SetDataReference. The constructor subscribes the
 * page's own protected handlers to its events, so on each invocation they run ahead of handlers
 * added later: fill controls on init, mark data as changing, read controls back and validate on
 * OK. OnInitDialog and OnFinishedDialog bracket a dialog session by attaching and then detaching
 * OnUpdateDialog and OnUpdateDialogUI on the matching data objects. Further internal methods pass
 * work to the data's parent object or to optional provider interfaces on the data.
 * CyDialogPageArgs carries a page dialog and an optional parent node, and adds pages under that
 * node or under the container's root.
 */
using System;
using System.Collections;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Drawing.Design;
using System.Resources;
using Brivelin.CyGUI.Base.Design;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.Preview;

using Brivelin.CyGUI.Base.Design;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// The root designer and CodeDom serializer let a page be designed as a surface of its own,
	/// besides being dropped from the toolbox onto other controls.
	/// </summary>
	[
	 ToolboxItem(true),
	 Designer(typeof(CyDialogPageDesigner)),
	 DesignTimeVisible(true),
	 Designer(typeof(CyDialogPageRootDesigner), typeof(System.ComponentModel.Design.IRootDesigner)),
	 System.ComponentModel.Design.Serialization.DesignerSerializer(typeof(CyDialogPageSerializer), typeof(System.ComponentModel.Design.Serialization.CodeDomSerializer))
	]
	public class CyDialogPage : UserControl, ISupportInitialize
	{
#region Constructors, etc

		// Constructors, etc 
		public CyDialogPage()
			: base()
		{
			// Child nodes are kept here while no node is assigned; PageNodes returns this
			// collection until AssignedPageNode is set, and the setter then copies its entries
			// under the new node.
			paPageNodes = new CyPageNodeCollection(new CyPageNode());
			paDynamicPageNodeData = new ArrayList();

			// Because these subscriptions happen first, the page's own reactions run before any
			// handler attached later, as multicast delegates are invoked in subscription order.
			this.DialogPageChanging += new EventHandler(this.OnDialogPageChanging);
			this.DialogPageChanged += new EventHandler(this.OnDialogPageChanged);
			this.DialogPageMayChanged += new EventHandler(this.OnDialogPageMayChanged);
			this.InitDialogPage += new CyInitDialogEventHandler(this.OnInitDialogPage);
			this.FinishingDialogPage += new CyFinishDialogEventHandler(this.OnFinishingDialogPage);
			this.FinishedDialogPage += new CyFinishDialogEventHandler(this.OnFinishedDialogPage);
		}

#endregion Constructors/Destructor, etc


#region Events

		// Events

		internal event CyPageTabOutHandler PageTabOut
		{
			// Lock-free add: the loop reads the current delegate, builds the combined one, and
			// publishes it only if the field still holds what was read. If another thread changed
			// the field in between, it retries. Since delegates are immutable, no half-built list
			// is ever seen. Every event below repeats this pattern.
			add
			{
				CyPageTabOutHandler oldEventHandler, assumedEventHandler = null;
				CyPageTabOutHandler newEventHandler;
				do
				{
					oldEventHandler = paPageTabOutHandler;
					newEventHandler = (CyPageTabOutHandler)(Delegate.Combine(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paPageTabOutHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
			// Delegate.Remove returns the list unchanged when the handler is absent, so the
			// exchange still succeeds and the loop ends after one pass.
			remove
			{
				CyPageTabOutHandler oldEventHandler, assumedEventHandler = null;
				CyPageTabOutHandler newEventHandler;
				do
				{
					oldEventHandler = paPageTabOutHandler;
					newEventHandler = (CyPageTabOutHandler)(Delegate.Remove(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paPageTabOutHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
		}

#endregion Events


#region Properties

		// Properties

		[
		 Browsable(false)
		]
		internal CyDialogPageContainer PageContainer
		{
			get
			{
				return paPageContainer;
			}
			set
			{
				paPageContainer = value;
			}
		}

		internal CyPageNode AssignedPageNode
		{
			get
			{
				return paPageNode;
			}
			set
			{
				// Setting null detaches the page's local children that are still under the old
				// node. Assigning a node when the old one was null or dynamically added copies
				// every local child under the new node. Finally, images cached on the page are
				// pushed to the node. Example: a page with TreeImage set and two local children,
				// assigned node N, leaves N with both children and that TreeImage. Text is not
				// copied here.
				CyPageNode oldPageNode = paPageNode;
				paPageNode = value;

				if (oldPageNode != null)
				{
					if (paPageNode == null)
					{
						foreach (CyPageNode pageNode in paPageNodes) { if (oldPageNode.PageNodes.Contains(pageNode)) oldPageNode.PageNodes.Remove(pageNode); }
					}
				}
				// When the old node was neither null nor dynamically added, the children are not
				// copied again.
				if (oldPageNode == null || oldPageNode.isDynamicallyAdded)
				{
					// Shared pages skip the copy, so their local children are not added under the
					// node.
					if (paPageNode != null && !(this is CySharedDialogPage))
					{
						foreach (CyPageNode pageNode in paPageNodes)
						{
							CyPageNode newPageNode = paPageNode.PageNodes.Add(pageNode);
						}
					}
				}

				if (paPageNode != null)
				{
					// Null cached images leave the node's own images untouched instead of clearing
					// them.
					if (paVisualSubParamImage != null)
					{
						paPageNode.ListImage = paVisualSubParamImage;
					}
					if (paVisualSubParamSelectedImage != null)
					{
						paPageNode.ListSelectedImage = paVisualSubParamSelectedImage;
					}
					if (paTreeImage != null)
					{
						paPageNode.TreeImage = paTreeImage;
					}
					if (paTreeSelectedImage != null)
					{
						paPageNode.TreeSelectedImage = paTreeSelectedImage;
					}
				}
			}
		}

		[
		 Browsable(false),
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)
		]
		public CyPageNode PageNode
		{
			get
			{
				return paPageNode;
			}
		}

		[
		 Browsable(false),
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)
		]
		public CyPageNodeCollection PageNodes
		{
			get
			{
				// After assignment, additions go straight under the node rather than into the
				// local collection.
				return (paPageNode == null ? paPageNodes : paPageNode.PageNodes);
			}
		}

		[
		 Category("Behavior"),
		 Browsable(true),
		 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)
		]
		public override String Text
		{
			get
			{
				return base.Text;
			}
			set
			{
				// Only a node assigned at the time of this call gets the new text;
				// AssignedPageNode does not copy Text to a node assigned later.
				base.Text = value;
				if (paPageNode != null)
				{
					paPageNode.Text = value;
				}
			}
		}

		internal Control InitiallyFocusedControl
		{
			get
			{
				return initiallyFocusedControl;
			}
		}

		/// <summary>
		/// Once a node is assigned, the getter reads the node, so an image set on the node
		/// elsewhere wins over the cached field. The setter always updates the cache so that a
		/// later assignment still receives it. The three image properties below work the same way.
		/// </summary>
		[
		 Category("Appearance")
		]
		public Image ListImage
		{
			get
			{
				if (paPageNode == null)
				{
					return paVisualSubParamImage;
				}
				else
				{
					return paPageNode.ListImage;
				}
			}
			set
			{
				paVisualSubParamImage = value;
				if (paPageNode != null)
				{
					paPageNode.ListImage = value;
				}
			}
		}

		[
		 Category("Appearance")
		]
		public Image ListSelectedImage
		{
			get
			{
				if (paPageNode == null)
				{
					return paVisualSubParamSelectedImage;
				}
				else
				{
					return paPageNode.ListSelectedImage;
				}
			}
			set
			{
				paVisualSubParamSelectedImage = value;
				if (paPageNode != null)
				{
					paPageNode.ListSelectedImage = value;
				}
			}
		}

		[
		 Category("Appearance")
		]
		public Image TreeImage
		{
			get
			{
				if (paPageNode == null)
				{
					return paTreeImage;
				}
				else
				{
					return paPageNode.TreeImage;
				}
			}
			set
			{
				paTreeImage = value;
				if (paPageNode != null)
				{
					paPageNode.TreeImage = value;
				}
			}
		}

		[
		 Category("Appearance")
		]
		public Image TreeSelectedImage
		{
			get
			{
				if (paPageNode == null)
				{
					return paTreeSelectedImage;
				}
				else
				{
					return paPageNode.TreeSelectedImage;
				}
			}
			set
			{
				paTreeSelectedImage = value;
				if (paPageNode != null)
				{
					paPageNode.TreeSelectedImage = value;
				}
			}
		}

		/// <summary>
		/// Read-only to callers; derived pages set the protected isCheckable field.
		/// </summary>
		public Boolean IsCheckable
		{
			get
			{
				return isCheckable;
			}
		}

		public Boolean IsChecked
		{
			get
			{
				return isChecked;
			}
			set
			{
				// The tree node's state is written only when it differs. Example: an Indeterminate
				// node with IsChecked set false becomes Unchecked, while an already Unchecked node
				// is left untouched. Without a node or tree node, only the field changes.
				isChecked = value;
				if (paPageNode != null && paPageNode.CTreeNode != null)
				{
					if (isChecked)
					{
						if (paPageNode.CTreeNode.CheckedState != CheckState.Checked)
						{
							paPageNode.CTreeNode.CheckedState = CheckState.Checked;
						}
					}
					else
					{
						if (paPageNode.CTreeNode.CheckedState != CheckState.Unchecked)
						{
							paPageNode.CTreeNode.CheckedState = CheckState.Unchecked;
						}
					}
				}
			}
		}

		/// <summary>
		/// Null until SetDataReference is called; the change handlers then return without doing
		/// anything.
		/// </summary>
		public CyDialogData Data
		{
			get
			{
				return paDialogData;
			}
		}

		/// <summary>
		/// True once this page's data has been applied to its parent object.
		/// </summary>
		internal Boolean IsDataObjectInitialized
		{
			get
			{
				return isDataObjectInitialized;
			}
			set
			{
				// ApplyDataToParent sets this to true after the data has been applied
				// successfully.
				isDataObjectInitialized = value;
			}
		}

#endregion Properties


#region Dialog-page events

		[
		 Category("CyDialogPage"),
		 Description("Occurs before the dialog-page is shown.")
		]
		public event CyInitDialogEventHandler InitDialogPage
		{
			add
			{
				CyInitDialogEventHandler oldEventHandler, assumedEventHandler = null;
				CyInitDialogEventHandler newEventHandler;
				do
				{
					oldEventHandler = paInitDialogHandler;
					newEventHandler = (CyInitDialogEventHandler)(Delegate.Combine(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paInitDialogHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
			remove
			{
				CyInitDialogEventHandler oldEventHandler, assumedEventHandler = null;
				CyInitDialogEventHandler newEventHandler;
				do
				{
					oldEventHandler = paInitDialogHandler;
					newEventHandler = (CyInitDialogEventHandler)(Delegate.Remove(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paInitDialogHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
		}

		/// <summary>
		/// The page's own OnDialogPageChanging is attached in the constructor and sets the data's
		/// Changing flag.
		/// </summary>
		[
		 Description("Should be fired when a dialog-page's control-value is changing."),
		 Category("CyDialogPage")
		]
		public event EventHandler DialogPageChanging
		{
			add
			{
				EventHandler oldEventHandler, assumedEventHandler = null;
				EventHandler newEventHandler;
				do
				{
					oldEventHandler = paDialogPageChangingHandler;
					newEventHandler = (EventHandler)(Delegate.Combine(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paDialogPageChangingHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
			remove
			{
				EventHandler oldEventHandler, assumedEventHandler = null;
				EventHandler newEventHandler;
				do
				{
					oldEventHandler = paDialogPageChangingHandler;
					newEventHandler = (EventHandler)(Delegate.Remove(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paDialogPageChangingHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
		}

		[
		 Description("Should be fired when a dialog-page's control-value has changed."),
		 Category("CyDialogPage")
		]
		public event EventHandler DialogPageChanged
		{
			add
			{
				EventHandler oldEventHandler, assumedEventHandler = null;
				EventHandler newEventHandler;
				do
				{
					oldEventHandler = paDialogPageChangedHandler;
					newEventHandler = (EventHandler)(Delegate.Combine(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paDialogPageChangedHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
			remove
			{
				EventHandler oldEventHandler, assumedEventHandler = null;
				EventHandler newEventHandler;
				do
				{
					oldEventHandler = paDialogPageChangedHandler;
					newEventHandler = (EventHandler)(Delegate.Remove(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paDialogPageChangedHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
		}

		[
		 Description("Should be fired when a dialog-page's control-value may have changed."),
		 Category("CyDialogPage")
		]
		public event EventHandler DialogPageMayChanged
		{
			add
			{
				EventHandler oldEventHandler, assumedEventHandler = null;
				EventHandler newEventHandler;
				do
				{
					oldEventHandler = paDialogPageMayChangedHandler;
					newEventHandler = (EventHandler)(Delegate.Combine(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paDialogPageMayChangedHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
			remove
			{
				EventHandler oldEventHandler, assumedEventHandler = null;
				EventHandler newEventHandler;
				do
				{
					oldEventHandler = paDialogPageMayChangedHandler;
					newEventHandler = (EventHandler)(Delegate.Remove(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paDialogPageMayChangedHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
		}

		[
		 Category("CyDialogPage"),
		 Description("Occurs before the dialog-page is closed.")
		]
		public event CyFinishDialogEventHandler FinishingDialogPage
		{
			add
			{
				CyFinishDialogEventHandler oldEventHandler, assumedEventHandler = null;
				CyFinishDialogEventHandler newEventHandler;
				do
				{
					oldEventHandler = paFinishingDialogHandler;
					newEventHandler = (CyFinishDialogEventHandler)(Delegate.Combine(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paFinishingDialogHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
			remove
			{
				CyFinishDialogEventHandler oldEventHandler, assumedEventHandler = null;
				CyFinishDialogEventHandler newEventHandler;
				do
				{
					oldEventHandler = paFinishingDialogHandler;
					newEventHandler = (CyFinishDialogEventHandler)(Delegate.Remove(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paFinishingDialogHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
		}

		[
		 Category("CyDialogPage"),
		 Description("Occurs after the dialog-page is closed.")
		]
		public event CyFinishDialogEventHandler FinishedDialogPage
		{
			add
			{
				CyFinishDialogEventHandler oldEventHandler, assumedEventHandler = null;
				CyFinishDialogEventHandler newEventHandler;
				do
				{
					oldEventHandler = paFinishedDialogHandler;
					newEventHandler = (CyFinishDialogEventHandler)(Delegate.Combine(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paFinishedDialogHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
			remove
			{
				CyFinishDialogEventHandler oldEventHandler, assumedEventHandler = null;
				CyFinishDialogEventHandler newEventHandler;
				do
				{
					oldEventHandler = paFinishedDialogHandler;
					newEventHandler = (CyFinishDialogEventHandler)(Delegate.Remove(oldEventHandler, value));
					assumedEventHandler = System.Threading.Interlocked.CompareExchange(ref paFinishedDialogHandler, newEventHandler, oldEventHandler);
				} while (!Object.ReferenceEquals(assumedEventHandler, oldEventHandler));
			}
		}

		/// <summary>
		/// Fills the controls from the data when the dialog starts.
		/// </summary>
		protected virtual void OnInitDialogPage(Object sender, CyInitDialogEventArgs e)
		{
			// The result is ignored. The base UpdateDialogData returns NoOperation, so a derived
			// override has to do the actual transfer.
			UpdateDialogData(false);
		}

		/// <summary>
		/// On OK a pending edit is read back first; invalid data keeps the dialog open.
		/// </summary>
		protected virtual void OnFinishingDialogPage(Object sender, CyFinishDialogEventArgs e)
		{
			// Cancel and other results skip validation, so closing without OK is never blocked
			// here.
			if (e.Result != DialogResult.OK)
			{
				return;
			}
			// This flushes a pending edit before Validated is checked. Example: the user types
			// into a box and presses OK at once; Changing is true, so OnDialogPageChanged calls
			// UpdateDialogData(true). If that returns DataInvalid, Validated becomes false and
			// e.Cancel keeps the dialog open. Checking first would miss that edit.
			OnDialogPageMayChanged(sender, e);
			if (paDialogData != null && !paDialogData.Validated)
			{
				e.Cancel = true;
			}
		}

		protected virtual void OnFinishedDialogPage(Object sender, CyFinishDialogEventArgs e)
		{
		}

		protected void OnDialogPageChanging(Object sender, EventArgs e)
		{
			// Derived pages can set updatingDialogData around their own writes to controls, so
			// those writes are not taken as user edits.
			if (paDialogData == null || updatingDialogData)
			{
				return;
			}
			paDialogData.Changing = true;
		}

		protected virtual void OnDialogPageChanged(Object sender, EventArgs e)
		{
			if (paDialogData == null || updatingDialogData)
			{
				return;
			}
			// True reads controls into the data. DataValidated broadcasts UpdateDialog through the
			// data to every page subscribed in OnInitDialog, this one included. DataInvalid clears
			// Validated. NoOperation, the base result, does nothing.
			UpdateDialogDataResult result = UpdateDialogData(true);
			switch (result)
			{
				case UpdateDialogDataResult.DataValidated:
					paDialogData.InvokeEvent(DialogDataEventType.UpdateDialog, null, e);
					break;
				case UpdateDialogDataResult.DataInvalid:
					paDialogData.Validated = false;
					break;
				default:
					break;
			}
		}

		protected void OnDialogPageMayChanged(Object sender, EventArgs e)
		{
			if (paDialogData == null || updatingDialogData)
			{
				return;
			}
			// Only a pending Changing flag leads to an update, and the flag is cleared afterwards.
			// A notification without a prior edit therefore does nothing.
			if (paDialogData.Changing)
			{
				this.OnDialogPageChanged(sender, e);
				paDialogData.Changing = false;
			}
		}

#endregion Dialog-page events

#region Other handlers

		/// <summary>
		/// These handlers wrap the original args with a reason. The wrapper is passed to the
		/// virtual OnDialogPageChanged and, on validation, on to UpdateDialog subscribers, who can
		/// branch on the reason.
		/// </summary>
		protected void OnVisualParamChanged(Object sender, EventArgs e)
		{
			OnDialogPageChanged(this, new CyDialogChangeEventArgs(DialogChangeReason.VisualParamChanged, e));
		}

		protected void OnNonVisualParamChanged(Object sender, EventArgs e)
		{
			OnDialogPageChanged(this, new CyDialogChangeEventArgs(DialogChangeReason.NonVisualParamChanged, e));
		}

		protected void OnMaterialChanged(Object sender, EventArgs e)
		{
			OnDialogPageChanged(this, new CyDialogChangeEventArgs(DialogChangeReason.MaterialChanged, e));
		}

		protected void OnTextureTransformed(Object sender, EventArgs e)
		{
			OnDialogPageChanged(this, new CyDialogChangeEventArgs(DialogChangeReason.TextureTransformed, e));
		}

		protected void OnVisualSubParamChanged(Object sender, EventArgs e)
		{
			OnDialogPageChanged(this, new CyDialogChangeEventArgs(DialogChangeReason.VisualSubParamChanged, e));
		}

		/// <summary>
		/// The low, medium and high variants differ only in the UpdateLevel they set, 100, 300 and
		/// 500, all with reason VisualSubParamChanged.
		/// </summary>
		protected void OnVisualLowSubParamChanged(Object sender, EventArgs e)
		{
			OnVisualParamChanged(sender, e, 100);
		}

		protected void OnVisualMediumSubParamChanged(Object sender, EventArgs e)
		{
			OnVisualParamChanged(sender, e, 300);
		}

		protected void OnVisualHighSubParamChanged(Object sender, EventArgs e)
		{
			OnVisualParamChanged(sender, e, 500);
		}

		private void OnVisualParamChanged(Object sender, EventArgs e, Int32 updateLevel)
		{
			CyDialogChangeEventArgs args = new CyDialogChangeEventArgs(DialogChangeReason.VisualSubParamChanged, e);
			args.UpdateLevel = updateLevel;
			OnDialogPageChanged(this, args);
		}

#endregion Other handlers


#region Aktionsmethoden

		// Aktionsmethoden
		internal virtual void OnInitDialog(CyInitDialogEventArgs e)
		{
			// Subscribers run first, with OnInitDialogPage at their head, and then the update
			// handlers are attached. Any exception is logged with its stack trace and swallowed,
			// so the dialog continues while later subscriptions in this method are skipped.
			try
			{
				if (paInitDialogHandler != null)
				{
					paInitDialogHandler(this, e);
				}

				// e.Data is subscribed without comparing it to paDialogData, whereas list entries
				// are subscribed only when they are this page's own data object.
				if (e.Data != null)
				{
					e.Data.UpdateDialog += new CyUpdateDialogEventHandler(this.OnUpdateDialog);
					e.Data.UpdateDialogUI += new CyUpdateDialogEventHandler(this.OnUpdateDialogUI);
				}
				if (e.DataList != null)
				{
					foreach (CyDialogData data in e.DataList)
					{
						// If the page's data appears several times across the lists, the handlers
						// are added once per occurrence; OnFinishedDialog removes them with the
						// same loops, so the counts match.
						if (data != null && data == paDialogData)
						{
							data.UpdateDialog += new CyUpdateDialogEventHandler(this.OnUpdateDialog);
							data.UpdateDialogUI += new CyUpdateDialogEventHandler(this.OnUpdateDialogUI);
						}
					}
				}
				if (e.DataLists != null)
				{
					foreach (IList dataList in e.DataLists)
					{
						// Each element is cast to CyDialogData; an element of another type throws,
						// and the catch below handles it.
						foreach (CyDialogData data in dataList)
						{
							if (data != null && data == paDialogData)
							{
								data.UpdateDialog += new CyUpdateDialogEventHandler(this.OnUpdateDialog);
								data.UpdateDialogUI += new CyUpdateDialogEventHandler(this.OnUpdateDialogUI);
							}
						}
					}
				}
			}
			catch (Exception exception)
			{
				Logging.Log(this, exception.StackTrace, LoggingType.Error);
			}
		}

		internal virtual void OnFinishingDialog(CyFinishDialogEventArgs e)
		{
			// finish dialog
			if (paFinishingDialogHandler != null)
			{
				// Unlike OnInitDialog, exceptions from subscribers are not caught here; a handler
				// can set e.Cancel to keep the dialog open.
				paFinishingDialogHandler(this, e);
			}
		}

		internal virtual void OnFinishedDialog(CyFinishDialogEventArgs e)
		{
			if (paFinishedDialogHandler != null)
			{
				paFinishedDialogHandler(this, e);
			}

			// Removal mirrors OnInitDialog exactly. New delegate instances still match, because
			// delegate equality compares target and method. Finished handlers run before removal,
			// so they can still receive updates.
			if (e.Data != null)
			{
				e.Data.UpdateDialog -= new CyUpdateDialogEventHandler(this.OnUpdateDialog);
				e.Data.UpdateDialogUI -= new CyUpdateDialogEventHandler(this.OnUpdateDialogUI);
			}
			if (e.DataList != null)
			{
				foreach (CyDialogData data in e.DataList)
				{
					if (data != null && data == paDialogData)
					{
						data.UpdateDialog -= new CyUpdateDialogEventHandler(this.OnUpdateDialog);
						data.UpdateDialogUI -= new CyUpdateDialogEventHandler(this.OnUpdateDialogUI);
					}
				}
			}
			if (e.DataLists != null)
			{
				foreach (IList dataList in e.DataLists)
				{
					foreach (CyDialogData data in dataList)
					{
						if (data != null && data == paDialogData)
						{
							data.UpdateDialog -= new CyUpdateDialogEventHandler(this.OnUpdateDialog);
							data.UpdateDialogUI -= new CyUpdateDialogEventHandler(this.OnUpdateDialogUI);
						}
					}
				}
			}
		}

#endregion Aktionsmethoden


#region Virtuelle Methoden

		// Virtuelle Methoden
		public virtual void OnPageActivating(CyDialogPageContainer sender, CyPageSelectionEventArgs psea)
		{
		}

		public virtual void OnPageActivated(CyDialogPageContainer sender, CyPageSelectionEventArgs psea)
		{
			if (sender != null && sender.ParentPageDialog != null)
			{
				// This reports the activation to the owning page dialog; the other hooks here are
				// empty, for derived pages to override.
				sender.ParentPageDialog.SetSelectionChanged(this, sender, psea);
			}
		}

		public virtual void OnPageDeactivating(CyDialogPageContainer sender, CyPageSelectionEventArgs psea)
		{
		}

		public virtual void OnPageDeactivated(CyDialogPageContainer sender, CyPageSelectionEventArgs psea)
		{
		}

		public virtual void OnPageCheckedChanged(CyDialogPageContainer sender, CyPageSelectionEventArgs psea)
		{
		}

#endregion Virtuelle Methoden


#region private Methoden

		// private Methoden
		private void InitializeComponent()
		{
			ResourceManager resources = new ResourceManager(typeof(CyDialogPage));
			this.AccessibleDescription = (string)(resources.GetString("MyDialogPage.AccessibleDescription"));
			this.AccessibleName = (string)(resources.GetString("MyDialogPage.AccessibleName"));
			this.AutoScroll = (bool)(resources.GetObject("MyDialogPage.AutoScroll"));
			this.AutoScrollMargin = (System.Drawing.Size)(resources.GetObject("MyDialogPage.AutoScrollMargin"));
			this.AutoScrollMinSize = (System.Drawing.Size)(resources.GetObject("MyDialogPage.AutoScrollMinSize"));
			this.BackgroundImage = (System.Drawing.Image)(resources.GetObject("MyDialogPage.BackgroundImage"));
			this.Enabled = (bool)(resources.GetObject("MyDialogPage.Enabled"));
			this.Font = (System.Drawing.Font)(resources.GetObject("MyDialogPage.Font"));
			this.ImeMode = (System.Windows.Forms.ImeMode)(resources.GetObject("MyDialogPage.ImeMode"));
			this.Location = (System.Drawing.Point)(resources.GetObject("MyDialogPage.Location"));
			this.Name = "MyDialogPage";
			this.RightToLeft = (System.Windows.Forms.RightToLeft)(resources.GetObject("MyDialogPage.RightToLeft"));
			this.Size = (System.Drawing.Size)(resources.GetObject("MyDialogPage.Size"));
		}

		public void BeginInit()
		{
		}

		public void EndInit()
		{
			// Entries queued in paDynamicPageNodeData become nodes through PageNodes, so they land
			// under an assigned node if there is one, else in the local collection. Clearing the
			// queue makes a second EndInit add nothing.
			AddDefaultDynamicPageNodes();
		}

		public void SetDataReference(CyDialogData data)
		{
			// ApplyDataToParent, InitializeUpdateOfParent and FinalizeUpdateOfParent dereference
			// this field without a null check, so it must be set before they are called.
			paDialogData = data;
		}

		private void AddDefaultDynamicPageNodes()
		{
			foreach (DynamicPageNodeData data in paDynamicPageNodeData)
			{
				CyPageNode pageNode = PageNodes.Add(
					data.PageDialog, 
					data.ImageIndex, 
					data.ListImage, 
					data.ListSelectedImage, 
					data.TreeImage, 
					data.TreeSelectedImage);
			}
			paDynamicPageNodeData.Clear();
		}

		private Boolean OnTabValidating(Boolean forward)
		{
			// The event is raised with the page's node as sender. Handlers report through
			// args.Success whether they moved focus out of the page.
			CyPageTabOutEventArgs args = new CyPageTabOutEventArgs(forward);
			if (paPageTabOutHandler != null)
			{
				paPageTabOutHandler(this.PageNode, args);
			}
			return args.Success;
		}

#endregion private Methoden


#region Geschützte Methoden

		// Geschützte Methoden

		protected override void OnResize(EventArgs e)
		{
			// Calls the OnResize method defined by the base class, so registered delegates receive the event
			base.OnResize(e);

			// The whole client area is repainted, so content drawn for the old size does not
			// linger.
			this.Invalidate(this.ClientRectangle);
		}

		protected override Boolean ProcessTabKey(Boolean forward)
		{
			// Tab stops only, nested controls included, with wrap off: at the last control the
			// move fails instead of cycling back. Example: focus on the last field and Tab
			// forward, so SelectNextControl returns false and PageTabOut is raised with forward
			// true.
			Boolean result = this.SelectNextControl(this.ActiveControl, forward, true, true, false);
			if (!result)
			{
				result = OnTabValidating(forward);
			}
			return result;
		}

#endregion Geschützte Methoden


#region Interne Methoden

		// Interne Methoden
		internal void Process()
		{
			// Flushes a pending edit the same way the MayChanged event does; null args reach
			// OnDialogPageChanged as the event args.
			OnDialogPageMayChanged(this, null);
		}

		internal void ApplyDataToParent(Boolean useInitializeUpdate)
		{
			// If the parent is not an ICyDialogObject, nothing happens. With useInitializeUpdate,
			// the state returned by InitializeUpdate is handed back to FinalizeUpdate to bracket
			// the apply.
			ICyDialogObject dialogObject = paDialogData.Parent as ICyDialogObject;
			if (dialogObject != null)
			{
				Boolean updatingState = true;
				if (useInitializeUpdate)
				{
					updatingState = dialogObject.InitializeUpdate();
				}
				// Only a successful apply clears Changing and Changed, notifies listeners with the
				// parent as sender and marks the page initialized. On failure the flags stay set,
				// so the pending changes remain visible.
				if (dialogObject.ApplyDataToObject(paDialogData, null))
				{
					paDialogData.Changing = false;
					paDialogData.Changed = false;
					paDialogData.OnFireUpdateDialog((object)dialogObject);
					isDataObjectInitialized = true;
				}
				if (useInitializeUpdate)
				{
					dialogObject.FinalizeUpdate(updatingState);
				}
			}
		}

		/// <summary>
		/// Returns true when there is no dialog object; callers pass the returned value back to
		/// FinalizeUpdateOfParent.
		/// </summary>
		internal Boolean InitializeUpdateOfParent()
		{
			ICyDialogObject dialogObject = paDialogData.Parent as ICyDialogObject;
			if (dialogObject != null)
			{
				return dialogObject.InitializeUpdate();
			}
			return true;
		}

		internal void FinalizeUpdateOfParent(Boolean updatingState)
		{
			ICyDialogObject dialogObject = paDialogData.Parent as ICyDialogObject;
			if (dialogObject != null)
			{
				dialogObject.FinalizeUpdate(updatingState);
			}
		}

		internal void GetDefaultsFromParent(CyDialogDefaultsEventArgs e)
		{
			ICyDialogDefaultsProvider defaultsProvider = paDialogData as ICyDialogDefaultsProvider;
			if (defaultsProvider != null)
			{
				try
				{
					// Controls are read into the data first so that the defaults reflect what is
					// on screen; any exception is swallowed and the defaults are written from
					// whatever the data holds.
					UpdateDialogDataResult result = UpdateDialogData(true);
				}
				catch
				{
				}
				// The config category name comes from the data itself, for the DefaultDialogData
				// category type.
				String categoryName = paDialogData.GetCategoryName(CyConfigCategoryType.DefaultDialogData);
				e.ConfigCategory = GlobalConfig.Categories[categoryName, true];
				Boolean forget = defaultsProvider.WriteDefaults(e);
				// The result of WriteDefaults is ignored; the data is told afterwards that its
				// defaults were written.
				paDialogData.OnWrittenDefaults(e);
			}
		}

		internal void InitializePropertyGridOptions(PropertyGrid grid)
		{
			ICyDialogOptionsProvider optionsProvider = paDialogData as ICyDialogOptionsProvider;
			if (optionsProvider != null)
			{
				// A null grid is an error only when the data supplies options; otherwise the grid
				// is ignored.
				if (grid == null)
				{
					throw new BaseArgumentNullException("PropertyGrid");
				}
				grid.SelectedObject = optionsProvider.Options;
			}
		}

		internal void InitializePreview(BrivelinPreview preview)
		{
			ICyDialogPreviewProvider previewProvider = paDialogData as ICyDialogPreviewProvider;
			if (previewProvider != null)
			{
				previewProvider.Preview3D = preview;
			}
		}

		internal void InitializePreviewObject()
		{
			ICyDialogPreviewProvider previewProvider = paDialogData as ICyDialogPreviewProvider;
			if (previewProvider != null)
			{
				// The preview object is created first. Then, if a preview is set and its parent
				// form is a PreviewToolWindow, that window is given the provider.
				previewProvider.CreatePreviewObject();
				if (previewProvider.Preview3D != null)
				{
					PreviewToolWindow childForm = previewProvider.Preview3D.ParentForm as PreviewToolWindow;
					if (childForm != null)
					{
						childForm.DesignTimePreview = previewProvider;
					}
				}
			}
		}

		internal void InitializePreset()
		{
			ICyDialogPresetProvider presetProvider = paDialogData as ICyDialogPresetProvider;
			if (presetProvider != null)
			{
				presetProvider.InitPresetData();
			}
		}

		internal void ReloadDefaultPreset()
		{
			ICyDialogPresetProvider presetProvider = paDialogData as ICyDialogPresetProvider;
			if (presetProvider != null)
			{
				presetProvider.LoadPresetData();
			}
		}

		internal void SaveDefaultPreset()
		{
			ICyDialogPresetProvider presetProvider = paDialogData as ICyDialogPresetProvider;
			if (presetProvider != null)
			{
				// The save status is ignored.
				Boolean status = presetProvider.SavePresetData();
			}
		}

		protected virtual UpdateDialogDataResult UpdateDialogData(Boolean updateDialogData)
		{
			// True copies controls into the data and false copies the data into the controls. The
			// return value decides whether OnDialogPageChanged broadcasts an update, marks the
			// data invalid, or does nothing.
			return UpdateDialogDataResult.NoOperation;		// Has to be overridden in derived dialog-page classes
		}

		protected virtual void OnUpdateDialog(Object sender, CyUpdateDialogEventArgs e)
		{
			// Refills the controls whenever the data raises UpdateDialog, including after this
			// page's own validated edit; updatingDialogData keeps the refill from counting as a
			// new edit.
			UpdateDialogDataResult result = UpdateDialogData(false);
		}

		protected virtual void OnUpdateDialogUI(Object sender, CyUpdateDialogEventArgs e)
		{
			// Without a container or parent dialog, no button states are refreshed.
			if (PageContainer != null)
			{
				if (PageContainer.ParentPageDialog != null)
				{
					PageContainer.ParentPageDialog.UpdateButtonStates();
				}
			}
		}

#endregion Interne Methoden


#region Membervariablen

		// Membervariablen
		private CyDialogPageContainer paPageContainer;
		/// <summary>
		/// Null until AssignedPageNode is set; it decides whether properties read from the node or
		/// from the page's own fields.
		/// </summary>
		private CyPageNode paPageNode;
		private readonly CyPageNodeCollection paPageNodes;
		/// <summary>
		/// Queue of DynamicPageNodeData entries that EndInit turns into child nodes and then
		/// empties.
		/// </summary>
		private readonly ArrayList paDynamicPageNodeData;
		private CyPageTabOutHandler paPageTabOutHandler;

		/// <summary>
		/// Cached images, pushed to the node on assignment and returned while no node is assigned.
		/// </summary>
		private Image paVisualSubParamImage;
		private Image paVisualSubParamSelectedImage;
		private Image paTreeImage;
		private Image paTreeSelectedImage;

		private CyDialogData paDialogData;

		/// <summary>
		/// While true, the changing, changed and may-changed handlers return at once.
		/// </summary>
		protected Boolean updatingDialogData;

		protected Boolean isCheckable;
		private Boolean isChecked;
		private Boolean isDataObjectInitialized;

		/// <summary>
		/// Exposed read-only through InitiallyFocusedControl; derived pages set it.
		/// </summary>
		protected Control initiallyFocusedControl;


		private CyInitDialogEventHandler paInitDialogHandler;

		private EventHandler paDialogPageChangingHandler;
		private EventHandler paDialogPageChangedHandler;
		private EventHandler paDialogPageMayChangedHandler;

		private CyFinishDialogEventHandler paFinishingDialogHandler;
		private CyFinishDialogEventHandler paFinishedDialogHandler;

		/// <summary>
		/// Holds the arguments of one PageNodes.Add call, to be replayed in
		/// AddDefaultDynamicPageNodes.
		/// </summary>
		private struct DynamicPageNodeData
		{
			public readonly CyDialogPage PageDialog;
			public readonly Int32 ImageIndex;
			public readonly Image ListImage;
			public readonly Image ListSelectedImage;
			public readonly Image TreeImage;
			public readonly Image TreeSelectedImage;

			public DynamicPageNodeData(
					CyDialogPage pageDialog,
					Int32 imageIndex,
					Image listImage,
					Image listSelectedImage,
					Image treeImage,
					Image treeSelectedImage)
			{
				this.PageDialog = pageDialog;
				this.ImageIndex = imageIndex;
				this.ListImage = listImage;
				this.ListSelectedImage = listSelectedImage;
				this.TreeImage = treeImage;
				this.TreeSelectedImage = treeSelectedImage;
			}
		
		}

#endregion Membervariablen
	}

	/// <summary>
	/// Carries the page dialog, an optional parent node and a deep-copy flag; AddDialogPage places
	/// pages under the parent node, or under the container's root when there is none.
	/// </summary>
	public class CyDialogPageArgs
	{
		private CyPageDialog paPageDialog;
		private CyPageNode parentPageNode;
		private Boolean deepCopyDataObjects;

		public CyDialogPageArgs(CyPageDialog pageDialog)
		{
			this.paPageDialog = pageDialog;
			this.parentPageNode = null;
			this.deepCopyDataObjects = false;
		}

		public CyDialogPageArgs(CyPageDialog pageDialog, CyPageNode parentPageNode)
		{
			this.paPageDialog = pageDialog;
			this.parentPageNode = parentPageNode;
			this.deepCopyDataObjects = false;
		}

		public CyDialogPageArgs(CyPageDialog pageDialog, CyPageNode parentPageNode, Boolean deepCopyDataObjects)
		{
			this.paPageDialog = pageDialog;
			this.parentPageNode = parentPageNode;
			this.deepCopyDataObjects = deepCopyDataObjects;
		}

		public CyPageDialog PageDialog
		{
			get
			{
				return paPageDialog;
			}
		}

		public CyDialogPageContainer PageContainer
		{
			get
			{
				// Reads through the page dialog, so a null page dialog throws here.
				return paPageDialog.PageContainer;
			}
		}

		public CyPageNode ParentPageNode
		{
			get
			{
				return parentPageNode;
			}
		}

		public Boolean DeepCopyDataObjects
		{
			get
			{
				return deepCopyDataObjects;
			}
		}

		public void AddDialogPage(CyDialogPage page)
		{
			// With a parent node, the page is nested under that node; otherwise it goes into the
			// container's top-level nodes.
			if (parentPageNode != null)
			{
				CyPageNode pageNode = parentPageNode.PageNodes.Add(page);
			}
			else
			{
				CyPageNode pageNode = this.PageContainer.PageNodes.Add(page);
			}
		}
	}
}
