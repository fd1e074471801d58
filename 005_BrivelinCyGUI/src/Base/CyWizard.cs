/*
 * Runs a page-by-page wizard dialog over cloned data objects. ShowDialog clones the caller's
 * CyDialogData list and lets each clone that is a page provider add pages. It then raises
 * InitDialog, whose built-in handler shows page 0, runs each page's init, and after an OK close
 * copies the edited clone values back into the originals by position. Page changes go through the
 * private CurrentPageIndex setter, which calls ShowCurrentPage to fire the deactivating/activating
 * and then deactivated/activated events on the wizard and the pages, and to swap the page into the
 * panel. Closing is decided by the Next and Cancel click handlers and the Closing handler, which
 * share the userClosing flag and finDlgEvtArgs. FinishingDialog subscribers can refuse a close by
 * setting Cancel.
 */
namespace Brivelin.CyGUI.Base
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Configuration;
	using System.Drawing;
	using System.Windows.Forms;
	using Brivelin.CyGUI.Controls;
	using Brivelin.PrilaZo;
	/// <summary>
	/// CyWizard implements a basic and simple wizard.
	/// </summary>
	public class CyWizard : Form, ICyDialogHelpProvider
	{
		/// <summary>
		/// Pages in display order; filled during ShowDialog by clones that implement
		/// ICyWizardPageProvider, and read by navigation, sizing and help.
		/// </summary>
		protected List<CyWizardPage> wizardPages;
		/// <summary>
		/// Returned by HelpType; nothing in this class assigns it, so it keeps the enum's default
		/// unless a subclass sets it.
		/// </summary>
		protected DialogHelpType helpType;
		/// <summary>
		/// Index of the shown page; -1 until the InitDialog handler moves to page 0, so the first
		/// move has no old page to deactivate.
		/// </summary>
		private int currPageIndex = -1;
		/// <summary>
		/// True once a close is accepted as a Finish, Cancel or modal dialog result; Closing uses
		/// it to let the close through, and Closed uses it to decide on copy-back.
		/// </summary>
		private bool userClosing;
		/// <summary>
		/// Set only by Show(bool); when true together with userClosing, Closed does the copy-back
		/// and finished notifications itself.
		/// </summary>
		private bool reactivate;
		/// <summary>
		/// The caller's list as given, or an empty list for null; on OK its entries receive the
		/// clones' values by position.
		/// </summary>
		private IList originalDataObjects;
		/// <summary>
		/// Shared init args holding the cloned list; reused when a pre-initialized page is
		/// initialized again on activation.
		/// </summary>
		internal CyInitDialogEventArgs initDlgEvtArgs;
		/// <summary>
		/// Shared finish args: created with result Cancel before the dialog shows, updated by the
		/// buttons and Closing, and passed to every finishing and finished handler.
		/// </summary>
		internal CyFinishDialogEventArgs finDlgEvtArgs;
		/// <summary>
		/// Backing fields of the four page-selection events; unlike the dialog events they are
		/// combined with plain += and -=.
		/// </summary>
		private PageSelectionEventHandler ActivatingHandler;
		private PageSelectionEventHandler ActivatedHandler;
		private PageSelectionEventHandler DeactivatingHandler;
		private PageSelectionEventHandler DeactivatedHandler;
		#region Initialization
		/// <summary>
		/// Subscribes the wizard's own handlers, so raising InitDialog selects page 0 and raising
		/// FinishingDialog notifies the pages on an OK finish.
		/// </summary>
		public CyWizard()
		{
			this.wizardPages = new List<CyWizardPage>();
			InitializeComponent();
			this.InitDialog += this.OnInitDialog;
			this.FinishingDialog += this.OnFinishingDialog;
		}
		
		/// <summary>
		/// Also unsubscribes the two handlers the constructor added.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
				this.InitDialog -= this.OnInitDialog;
				this.FinishingDialog -= this.OnFinishingDialog;
			}
			base.Dispose(disposing);
		}
		#endregion
		#region Show Dialog
		public DialogResult ShowDialog()
		{
			return this.ShowDialog(null, null);
		}
		
		public DialogResult ShowDialog(IWin32Window owner)
		{
			return this.ShowDialog(owner, null);
		}
		
		/// <summary>
		/// Every element of originalDataObjects must be a CyDialogData, since the foreach casts
		/// each one. Returns Abort without showing the form when no clone contributed a page.
		/// </summary>
		public DialogResult ShowDialog(IWin32Window owner, IList originalDataObjects)
		{
			this.originalDataObjects = originalDataObjects ?? new ArrayList();
			// The wizard edits only clones, so a cancelled run leaves the caller's objects
			// untouched.
			ArrayList copyOfObjects = new ArrayList(this.originalDataObjects.Count);
			foreach (CyDialogData obj in this.originalDataObjects)
			{
				copyOfObjects.Add(obj.Clone());
			}
			foreach (CyDialogData obj in copyOfObjects)
			{
				// Pages are collected from the clones, so page code works on the copies.
				ICyWizardPageProvider provider = obj as ICyWizardPageProvider;
				if (provider != null)
					provider.AddWizardPages(new CyWizardPageArgs(this));
			}
			if (0 == wizardPages.Count)
			{
				MessageBox.Show(owner, ResourceHelper.GetString("no_wizard_pages"), ResourceHelper.GetString("application_name"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return DialogResult.Abort;
			}
			// Each clone gets the whole copy list, so code handling one object can reach the other
			// copies.
			foreach (CyDialogData item in copyOfObjects)
			{
				item.DialogDataObjects = copyOfObjects;
			}
			initDlgEvtArgs = new CyInitDialogEventArgs(copyOfObjects);
			
			// The constructor's handler sets CurrentPageIndex to 0 here, so page 0 is activated
			// and placed in the panel before any page's OnInitWizardPage below runs.
			OnInitDialog(initDlgEvtArgs);
			foreach (CyWizardPage page in wizardPages)
			{
				page.OnInitWizardPage(initDlgEvtArgs);
			}
			
			// Result starts as Cancel, so a close that no button updated reports Cancel.
			finDlgEvtArgs = new CyFinishDialogEventArgs(copyOfObjects, DialogResult.Cancel);
			
			DialogResult result = base.ShowDialog(owner);
			if (result == DialogResult.OK)
			{
				foreach (CyDialogData item in copyOfObjects)
				{
					item.DialogDataObjects = null;
				}
				// Pairs originals and clones by position, e.g. original 2 takes clone 2's values;
				// this holds because the clones were made in list order.
				for (int i = 0; i < this.originalDataObjects.Count; i++)
				{
					
					CyDialogData objToReplace = this.originalDataObjects[i] as CyDialogData;
					if (objToReplace != null)
					{
						objToReplace.CopyValuesFrom(copyOfObjects[i] as CyDialogData);
						objToReplace.OnFireUpdateDialog();
					}
				}
			}
			
			// Runs on every outcome, not only OK, followed by each page's finished hook.
			OnFinishedDialog();
			
			foreach (CyWizardPage page in wizardPages)
			{
				page.OnFinishedWizardPage(finDlgEvtArgs);
			}
			return result;
		}
		
		/// <summary>
		/// Shows the wizard modelessly; an exception from Show is logged at debug level with its
		/// stack trace and not rethrown. With reactivateModalDialog true, Closed later reads
		/// originalDataObjects and finDlgEvtArgs, which ShowDialog sets up.
		/// </summary>
		public void Show(bool reactivateModalDialog)
		{
			try
			{
				this.reactivate = reactivateModalDialog;
				base.Show();
			}
			catch (Exception exception)
			{
				Logging.Log(this, exception.StackTrace, LoggingType.Debug);
			}
		}
		#endregion
		#region Events
		/// <summary>
		/// Signature of the four page-selection events; one args object goes to every phase of a
		/// single page change.
		/// </summary>
		public delegate void PageSelectionEventHandler(CyWizard sender, CyWizardPageSelectionCancelEventArgs cea);
		/// <summary>
		/// initDialogEventHandler
		/// </summary>
		private CyInitDialogEventHandler initDialogEventHandler;
		/// <summary>
		/// Occurs before the dialog is shown.
		/// </summary>
		[Category("CyWizard Dialog")]
		[Description("Occurs before the dialog is shown.")]
		public event CyInitDialogEventHandler InitDialog
		{
			// Lock-free add: reads the delegate, combines the handler, and stores the result only
			// if the field still holds what was read; if another thread changed it meanwhile, the
			// loop retries with the newer value.
			add
			{
				CyInitDialogEventHandler temp1;
				CyInitDialogEventHandler temp2 = this.initDialogEventHandler;
				do
				{
					temp1 = temp2;
					CyInitDialogEventHandler temp3 = (CyInitDialogEventHandler)Delegate.Combine(temp1, value);
					temp2 = System.Threading.Interlocked.CompareExchange<CyInitDialogEventHandler>(ref this.initDialogEventHandler, temp3, temp1);
				}
				while (temp2 != temp1);
			}
			// Same compare-and-swap retry as add, using Delegate.Remove.
			remove
			{
				CyInitDialogEventHandler temp1;
				CyInitDialogEventHandler temp2 = this.initDialogEventHandler;
				do
				{
					temp1 = temp2;
					CyInitDialogEventHandler temp3 = (CyInitDialogEventHandler)Delegate.Remove(temp1, value);
					temp2 = System.Threading.Interlocked.CompareExchange<CyInitDialogEventHandler>(ref this.initDialogEventHandler, temp3, temp1);
				}
				while (temp2 != temp1);
			}
		}
		/// <summary>
		/// finishingDialogEventHandler
		/// </summary>
		private CyFinishDialogEventHandler finishingDialogEventHandler;
		/// <summary>
		/// Occurs before the dialog is closed.
		/// </summary>
		[Category("CyWizard Dialog")]
		[Description("Occurs before the dialog is closed.")]
		public event CyFinishDialogEventHandler FinishingDialog
		{
			// Same lock-free retry pattern as InitDialog.
			add
			{
				CyFinishDialogEventHandler temp1;
				CyFinishDialogEventHandler temp2 = this.finishingDialogEventHandler;
				do
				{
					temp1 = temp2;
					CyFinishDialogEventHandler temp3 = (CyFinishDialogEventHandler)Delegate.Combine(temp1, value);
					temp2 = System.Threading.Interlocked.CompareExchange<CyFinishDialogEventHandler>(ref this.finishingDialogEventHandler, temp3, temp1);
				}
				while (temp2 != temp1);
			}
			remove
			{
				CyFinishDialogEventHandler temp1;
				CyFinishDialogEventHandler temp2 = this.finishingDialogEventHandler;
				do
				{
					temp1 = temp2;
					CyFinishDialogEventHandler temp3 = (CyFinishDialogEventHandler)Delegate.Remove(temp1, value);
					temp2 = System.Threading.Interlocked.CompareExchange<CyFinishDialogEventHandler>(ref this.finishingDialogEventHandler, temp3, temp1);
				}
				while (temp2 != temp1);
			}
		}
		/// <summary>
		/// Raised after the dialog closes, with the same finDlgEvtArgs that FinishingDialog
		/// received.
		/// </summary>
		private CyFinishDialogEventHandler finishedDialogEventHandler;
		/// <summary>
		/// Occurs after the dialog is closed.
		/// </summary>
		[Category("CyWizard Dialog")]
		[Description("Occurs after the dialog is closed.")]
		public event CyFinishDialogEventHandler FinishedDialog
		{
			add
			{
				CyFinishDialogEventHandler temp1;
				CyFinishDialogEventHandler temp2 = this.finishedDialogEventHandler;
				do
				{
					temp1 = temp2;
					CyFinishDialogEventHandler temp3 = (CyFinishDialogEventHandler)Delegate.Combine(temp1, value);
					temp2 = System.Threading.Interlocked.CompareExchange<CyFinishDialogEventHandler>(ref this.finishedDialogEventHandler, temp3, temp1);
				}
				while (temp2 != temp1);
			}
			remove
			{
				CyFinishDialogEventHandler temp1;
				CyFinishDialogEventHandler temp2 = this.finishedDialogEventHandler;
				do
				{
					temp1 = temp2;
					CyFinishDialogEventHandler temp3 = (CyFinishDialogEventHandler)Delegate.Remove(temp1, value);
					temp2 = System.Threading.Interlocked.CompareExchange<CyFinishDialogEventHandler>(ref this.finishedDialogEventHandler, temp3, temp1);
				}
				while (temp2 != temp1);
			}
		}
		/// <summary>
		/// Fired before a page is activated.
		/// </summary>
		[Category("Page Selection")]
		[Description("Fired before a page is activated.")]
		public event PageSelectionEventHandler PageActivating
		{
			add
			{
				this.ActivatingHandler += value;
			}
			remove
			{
				this.ActivatingHandler -= value;
			}
		}
		/// <summary>
		/// Fired after a page is activated.
		/// </summary>
		[Category("Page Selection")]
		[Description("Fired after a page is activated.")]
		public event PageSelectionEventHandler PageActivated
		{
			add
			{
				this.ActivatedHandler += value;
			}
			remove
			{
				this.ActivatedHandler -= value;
			}
		}
		/// <summary>
		/// Fired before a page is deactivated.
		/// </summary>
		[Category("Page Selection")]
		[Description("Fired before a page is deactivated.")]
		public event PageSelectionEventHandler PageDeactivating
		{
			add
			{
				this.DeactivatingHandler += value;
			}
			remove
			{
				this.DeactivatingHandler -= value;
			}
		}
		/// <summary>
		/// Fired after a page is deactivated.
		/// </summary>
		[Category("Page Selection")]
		[Description("Fired after a page is deactivated.")]
		public event PageSelectionEventHandler PageDeactivated
		{
			add
			{
				this.DeactivatedHandler += value;
			}
			remove
			{
				this.DeactivatedHandler -= value;
			}
		}
		/// <summary>
		/// Raises the InitDialog event before the dialog is shown.
		/// </summary>
		/// <param name="e">The event data.</param>
		internal virtual void OnInitDialog(CyInitDialogEventArgs e)
		{
			if (this.initDialogEventHandler != null)
			{
				this.initDialogEventHandler(this, e);
			}
		}
		/// <summary>
		/// Called by sub-classes when the dialog is about to be closed.
		/// </summary>
		internal virtual void OnFinishingDialog()
		{
			// A subscriber that sets Cancel on the shared args makes Closing keep the dialog open.
			if (this.finishingDialogEventHandler != null)
			{
				this.finishingDialogEventHandler(this, this.finDlgEvtArgs);
			}
		}
		/// <summary>
		/// Called by sub-classes after the dialog is closed.
		/// </summary>
		internal virtual void OnFinishedDialog()
		{
			if (this.finishedDialogEventHandler != null)
			{
				this.finishedDialogEventHandler(this, this.finDlgEvtArgs);
			}
		}
		/// <summary>
		/// Called by sub-classes to notify that a page is about to be activated.
		/// </summary>
		/// <param name="cea"></param>
		protected virtual void FirePageActivating(
			CyWizardPageSelectionCancelEventArgs cea)
		{
			if (this.ActivatingHandler != null)
				this.ActivatingHandler(this, cea);
		}
		/// <summary>
		/// Called by sub-classes to notify that a page has been activated.
		/// </summary>
		/// <param name="cea"></param>
		protected virtual void FirePageActivated(
			CyWizardPageSelectionCancelEventArgs cea)
		{
			if (this.ActivatedHandler != null)
				this.ActivatedHandler(this, cea);
		}
		/// <summary>
		/// Called by sub-classes to notify that a page is about to be deactivated.
		/// </summary>
		/// <param name="cea"></param>
		protected virtual void FirePageDeactivating(
			CyWizardPageSelectionCancelEventArgs cea)
		{
			if (this.DeactivatingHandler != null)
				this.DeactivatingHandler(this, cea);
		}
		/// <summary>
		/// Called by sub-classes to notify that a page has been deactivated.
		/// </summary>
		/// <param name="cea"></param>
		protected virtual void FirePageDeactivated(
			CyWizardPageSelectionCancelEventArgs cea)
		{
			if (this.DeactivatedHandler != null)
				this.DeactivatedHandler(this, cea);
		}
		#endregion
		#region Controls' Events
		/// <summary>
		/// Prev is disabled on page 0 by the index setter, so a click steps back from page 1 or
		/// later; a refused change keeps the current index.
		/// </summary>
		private void btnPrev_Click(object sender, EventArgs e)
		{
				CurrentPageIndex--;
		}
		
		/// <summary>
		/// A modal dialog closes on its own because btnCancel carries DialogResult.Cancel; only a
		/// modeless wizard is closed here. Without finish args (before ShowDialog builds them) the
		/// close is not marked as accepted.
		/// </summary>
		private void btnCancel_Click(object sender, EventArgs e)
		{
			this.userClosing = false;
			if (finDlgEvtArgs != null)
			{
				finDlgEvtArgs.Cancel = false;
				finDlgEvtArgs.Result = DialogResult.Cancel;
				this.userClosing = true;
			}
			if (!this.Modal)
			{
				this.Close();
			}
		}
		/// <summary>
		/// Maps HelpType to a Help.ShowHelp call against HelpFile; a null HelpPage counts as empty.
		/// </summary>
		private void btnHelp_Click(object sender, EventArgs e)
		{
			string helpPage = this.HelpPage;
			if (helpPage == null)
			{
				helpPage = string.Empty;
			}
			switch (this.HelpType)
			{
				case DialogHelpType.HtmlPage:
					// HtmlPage with no page name falls back to the table of contents.
					if (string.IsNullOrEmpty(helpPage))
					{
						Help.ShowHelp(this, this.HelpFile, HelpNavigator.TableOfContents);
					}
					else
					{
						Help.ShowHelp(this, this.HelpFile, helpPage);
					}
					return;
				
				// Content and any unlisted type open the table of contents.
				case DialogHelpType.Content:
				default:
					Help.ShowHelp(this, this.HelpFile, HelpNavigator.TableOfContents);
					return;
				
				case DialogHelpType.Index:
					Help.ShowHelp(this, this.HelpFile, HelpNavigator.Index);
					return;
				
				case DialogHelpType.Search:
					// The help page string is passed as the Find parameter.
					Help.ShowHelp(this, this.HelpFile, HelpNavigator.Find, helpPage);
					return;
			}
		}
		
		/// <summary>
		/// On becoming visible, sizes to the largest page, taking height and width maxima
		/// separately, e.g. pages 300x200 and 250x400 give 300x400.
		/// </summary>
		private void CyWizard_VisibleChanged(object sender, EventArgs e)
		{
			if (this.Visible)
			{
				// resize the wizard to match the largest wizard page
				Size size = new Size();
				foreach (CyWizardPage page in this.wizardPages)
				{
					if (size.Height < page.Size.Height)
					{
						size.Height = page.Size.Height;
					}
					if (size.Width < page.Size.Width)
					{
						size.Width = page.Size.Width;
					}
				}
				
				// Swaps the panel's current height for the tallest page's, e.g. form 500, panel
				// 300 and tallest page 400 give 600; the form can shrink as well as grow.
				this.Height = this.Height - panPages.Height + size.Height;
				// Width only grows, and is compared with the whole form width, not the panel's.
				if (size.Width > this.Width)
				{
					this.Width = size.Width;
				}
				
				this.CenterToScreen();
			}
		}
		#endregion Controls' Events
		#region CyWizard Events
		protected virtual void CyWizard_Load(Object sender, EventArgs e)
		{
		}
		
		/// <summary> 
		/// Handles the closing of the wizard.
		/// This one fires the FinishingDialog event and
		/// cancels the closing if requested
		/// </summary>
		protected virtual void CyWizard_Closing(object sender, CancelEventArgs e)
		{
			// Null when Closing was raised with a plain CancelEventArgs; the close-reason check
			// below is then skipped.
			FormClosingEventArgs fcea = e as FormClosingEventArgs;
			// Mono closes a modal dialog as soon as a button sets its DialogResult (as a user's
			// close), before the button's Click handler: Next before the last page stays open (its
			// Click turns the page); else the dialog's own result is taken, as the Click would
			// (also after a refused finish, whose Click left userClosing set).
			if (this.Modal && this.DialogResult != DialogResult.None && finDlgEvtArgs != null)
			{
				if (this.DialogResult == DialogResult.OK && !this.OnLastPage)
				{
					e.Cancel = true;
					return;
				}
				finDlgEvtArgs.Cancel = false;
				finDlgEvtArgs.Result = this.DialogResult;
				this.userClosing = true;
			}
			// A close not accepted by a button and whose reason is not UserClosing, such as
			// FormOwnerClosing or ApplicationExitCall, is refused.
			if (!this.userClosing)
			{
				if (fcea != null)
				{
					if (fcea.CloseReason != CloseReason.UserClosing)
					{
						e.Cancel = true;
						return;
					}
				}
			}
			// The built-in FinishingDialog handler notifies the pages only when Result is OK.
			this.OnFinishingDialog();
			if (this.finDlgEvtArgs != null)
			{
				if (this.finDlgEvtArgs.Cancel)
				{
					// Refused: the next Finish or Cancel is taken as the first one was.
					e.Cancel = true;
					this.userClosing = false;
				}
			}
		}
		/// <summary>
		/// Does the copy-back and finished notifications only for a wizard opened with Show(true)
		/// and closed through an accepted close; for modal runs ShowDialog does this work after its
		/// own call returns.
		/// </summary>
		protected virtual void CyWizard_Closed(object sender, EventArgs e)
		{
			if (this.reactivate && this.userClosing)
			{
				if(this.finDlgEvtArgs.Result == DialogResult.OK)
				{
					// Same steps as the OK branch of ShowDialog, using the clones in
					// finDlgEvtArgs.DataList, paired with the originals by position.
					foreach (CyDialogData item in this.finDlgEvtArgs.DataList)
					{
						item.DialogDataObjects = null;
					}
					for (int i = 0; i < this.originalDataObjects.Count; i++)
					{
						
						CyDialogData objToReplace = this.originalDataObjects[i] as CyDialogData;
						if (objToReplace != null)
						{
							objToReplace.CopyValuesFrom(this.finDlgEvtArgs.DataList[i] as CyDialogData);
							objToReplace.OnFireUpdateDialog();
						}
					}
				}
				
				this.OnFinishedDialog();
				
				foreach (CyWizardPage page in this.wizardPages)
				{
					page.OnFinishedWizardPage(this.finDlgEvtArgs);
				}
			}
			else
			{
				// Otherwise a modeless wizard raises only FinishedDialog, with no copy-back and no
				// page hooks.
				if(!this.Modal)
				{
					this.OnFinishedDialog();
				}
			}
		}
		#endregion CyWizard Events
		#region CyWizard Event Implementations
		/// <summary>
		/// Moving from -1 to 0 shows the first page; the setter throws on an empty page list, which
		/// ShowDialog avoids by returning Abort first.
		/// </summary>
		protected virtual void OnInitDialog(object sender, CyInitDialogEventArgs e)
		{
			this.CurrentPageIndex = 0;
		}
		
		/// <summary>
		/// Only an OK finish reaches the pages: the current page gets ExplicitWizardPageMayChanged,
		/// then every page gets OnFinishingWizardPage; a Cancel set on the shared args refuses the
		/// close in Closing.
		/// </summary>
		protected virtual void OnFinishingDialog(object sender, CyFinishDialogEventArgs e)
		{
			if (e.Result != DialogResult.OK)
				return;
			int index = currPageIndex;
			this.wizardPages[index].ExplicitWizardPageMayChanged();
			foreach (CyWizardPage page in wizardPages)
			{
				page.OnFinishingWizardPage(this.finDlgEvtArgs);
			}
		}
		#endregion CyWizard Event Implementations
		#region Properties
		public List<CyWizardPage> WizardPages
		{
			get
			{
				return this.wizardPages;
			}
		}
		public bool UserClosing
		{
			get
			{
				return this.userClosing;
			}
		}
		/// <summary>
		/// True on the last page or with no pages: with 3 pages, index 2 gives 2 &gt;= 2; with
		/// none, -1 &gt;= -1.
		/// </summary>
		private bool OnLastPage
		{
			get
			{
				return this.CurrentPageIndex >= WizardPages.Count - 1;
			}
		}
		private int CurrentPageIndex
		{
			get
			{
				return this.currPageIndex;
			}
			set
			{
				// Setting the same index does nothing, so no events fire and the buttons stay as
				// they are.
				if (this.currPageIndex != value)
				{
					
					// Any index outside the page list throws with the resource key, including a
					// decrement below 0.
					if (value < 0 || value >= WizardPages.Count)
					{
						throw new BaseArgumentOutOfRangeException("page_index_out_of_bounds");
					}
					int oldPageIndex = currPageIndex;
					// Stored before ShowCurrentPage because that method reads currPageIndex to
					// choose the page, title and description shown; on a cancel the old index is
					// restored and the panel still holds the old page.
					currPageIndex = value;
					bool shouldCancel = ShowCurrentPage(oldPageIndex, this.currPageIndex);
					if (shouldCancel)
					{
						currPageIndex = oldPageIndex;
					}
					
					// Runs even after a cancel, so the buttons match the index kept: the last page
					// turns Next into Finish, and Prev is off only on page 0.
					if(this.OnLastPage)
					{
						
						this.btnNext.Text = ResourceHelper.GetString("&finish");
					}
					else
					{
						
						this.btnNext.Text = ResourceHelper.GetString("&next_step");
					}
					this.btnPrev.Enabled = (this.currPageIndex != 0);
				}
			}
		}

		/// <summary>
		/// Returns true when the change must be cancelled. One args object carries both pages
		/// through all phases, so a Cancel set while deactivating also stops activation.
		/// </summary>
		private bool ShowCurrentPage(int oldPageIndex, int newPageIndex)
		{
			CyWizardPage oldPage = null;
			if (oldPageIndex >= 0)
			{
				if (oldPageIndex < wizardPages.Count)
				{
					oldPage = wizardPages[oldPageIndex];
				}
			}

			if (newPageIndex < 0 || newPageIndex >= wizardPages.Count)
			{
				return true;
			}
			CyWizardPage newPage = wizardPages[newPageIndex];

			CyWizardPageSelectionCancelEventArgs cea = new CyWizardPageSelectionCancelEventArgs(oldPage, newPage);
			if (oldPage != null)
			{
				// In the -ing phases the wizard event fires before the page's own hook; in the -ed
				// phases below the page hook comes first.
				this.FirePageDeactivating(cea);
				oldPage.OnPageDeactivating(this, cea);
			}
			if (cea.Cancel)
			{
				return true;
			}

			// When a page reports PreInitialized at activation, it gets PostInitialize and then
			// another OnInitWizardPage with the shared init args.
			ISupportPreInitialize itemToInitialize = null;
			if (newPage != null)
			{
				itemToInitialize = newPage as ISupportPreInitialize;
			}
			if (itemToInitialize != null)
			{
				if (itemToInitialize.PreInitialized)
				{
					itemToInitialize.PostInitialize();
					newPage.OnInitWizardPage(this.initDlgEvtArgs);
				}
			}

			if (newPage != null)
			{
				this.FirePageActivating(cea);
				newPage.OnPageActivating(this, cea);
			}
			// A cancel from the activating handlers leaves the old page shown, although its
			// deactivating hooks have already run.
			if (cea.Cancel)
			{
				return true;
			}

			// The panel holds exactly the current page.
			panPages.Controls.Clear();
			panPages.Controls.Add(wizardPages[currPageIndex]);

			this.labPageTitle.Text = wizardPages[currPageIndex].Text;
			this.labPageDescription.Text = wizardPages[currPageIndex].Description;

			if (oldPage != null)
			{
				oldPage.OnPageDeactivated(this, cea);
				this.FirePageDeactivated(cea);
			}
			if (newPage != null)
			{
				newPage.OnPageActivated(this, cea);
				this.FirePageActivated(cea);
			}
			return false;
		}
		#endregion Properties
		#region ICyDialogHelpProvider Members
		public string HelpFile
		{
			get
			{
				// The check uses ">= 0", so every page, page 0 included, may supply its own help
				// file and help page. A page that is not a help provider falls back to its type's full name as
				// the help page.
				if ((this.currPageIndex >= 0) && (this.currPageIndex < this.wizardPages.Count))
				{
					ICyDialogHelpProvider helpProvider = this.wizardPages[this.currPageIndex] as ICyDialogHelpProvider;
					if (helpProvider != null)
					{
						return helpProvider.HelpFile;
					}
				}
				// Falls back to the cywizard_helpfile application setting, which is null when the
				// key is absent.
				return ConfigurationManager.AppSettings["cywizard_helpfile"];
			}
		}
		/// <summary>
		/// An index out of range, as before the first page is shown, gives an empty string.
		/// </summary>
		public virtual string HelpPage
		{
			get
			{
				if ((this.currPageIndex >= 0) && (this.currPageIndex < this.wizardPages.Count))
				{
					ICyDialogHelpProvider helpProvider = this.wizardPages[this.currPageIndex] as ICyDialogHelpProvider;
					if (helpProvider == null)
					{
						return this.wizardPages[this.currPageIndex].GetType().FullName;
					}
					return helpProvider.HelpPage;
				}
				return string.Empty;
			}
		}
		public virtual DialogHelpType HelpType
		{
			get
			{
				return this.helpType;
			}
		}
		#endregion ICyDialogHelpProvider

		#region Component Designer generated code
		/// <summary>
		/// Next is the AcceptButton with DialogResult OK and Cancel is the CancelButton with
		/// DialogResult Cancel, so Enter and Escape act as those buttons; in a modal run their
		/// clicks set the form's DialogResult. Closing, Closed, VisibleChanged and Load are wired
		/// here.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CyWizard));
			this.panPages = new System.Windows.Forms.Panel();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.cyPanel1 = new CyPanel();
			this.labPageDescription = new System.Windows.Forms.Label();
			this.labPageTitle = new System.Windows.Forms.Label();
			this.panMain = new System.Windows.Forms.Panel();
			this.btnHelp = new System.Windows.Forms.Button();
			this.btnPrev = new System.Windows.Forms.Button();
			this.btnNext = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.cyPanel1.SuspendLayout();
			this.panMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// panPages
			// 
			resources.ApplyResources(this.panPages, "panPages");
			this.panPages.Name = "panPages";
			// 
			// cyPanel1
			// 
			this.cyPanel1.BackColor = System.Drawing.Color.White;
			this.cyPanel1.Controls.Add(this.labPageDescription);
			this.cyPanel1.Controls.Add(this.labPageTitle);
			resources.ApplyResources(this.cyPanel1, "cyPanel1");
			this.cyPanel1.ForeColor = System.Drawing.Color.LightSteelBlue;
			this.cyPanel1.GradientMode = Brivelin.CyGUI.Controls.CyPanel.PanelGradientMode.Vertical;
			this.cyPanel1.Name = "cyPanel1";
			// 
			// labPageDescription
			// 
			resources.ApplyResources(this.labPageDescription, "labPageDescription");
			this.labPageDescription.BackColor = System.Drawing.Color.Transparent;
			this.labPageDescription.ForeColor = System.Drawing.Color.Black;
			this.labPageDescription.Name = "labPageDescription";
			// 
			// labPageTitle
			// 
			resources.ApplyResources(this.labPageTitle, "labPageTitle");
			this.labPageTitle.BackColor = System.Drawing.Color.Transparent;
			this.labPageTitle.ForeColor = System.Drawing.Color.Black;
			this.labPageTitle.Name = "labPageTitle";
			// 
			// panMain
			// 
			this.panMain.Controls.Add(this.btnHelp);
			this.panMain.Controls.Add(this.btnPrev);
			this.panMain.Controls.Add(this.btnNext);
			this.panMain.Controls.Add(this.btnCancel);
			resources.ApplyResources(this.panMain, "panMain");
			this.panMain.Name = "panMain";
			// 
			// btnHelp
			// 
			resources.ApplyResources(this.btnHelp, "btnHelp");
			this.btnHelp.Name = "btnHelp";
			this.btnHelp.UseVisualStyleBackColor = true;
			this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
			// 
			// btnPrev
			// 
			resources.ApplyResources(this.btnPrev, "btnPrev");
			this.btnPrev.Name = "btnPrev";
			this.btnPrev.UseVisualStyleBackColor = true;
			this.btnPrev.Click += new System.EventHandler(this.btnPrev_Click);
			// 
			// btnNext
			// 
			resources.ApplyResources(this.btnNext, "btnNext");
			this.btnNext.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnNext.Name = "btnNext";
			this.btnNext.UseVisualStyleBackColor = true;
			this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// groupBox1
			// 
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// CyWizard
			// 
			this.AcceptButton = this.btnNext;
			resources.ApplyResources(this, "$this");
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.panMain);
			this.Controls.Add(this.cyPanel1);
			this.Controls.Add(this.panPages);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "CyWizard";
			this.ShowInTaskbar = false;
			this.Closed += new System.EventHandler(this.CyWizard_Closed);
			this.VisibleChanged += new System.EventHandler(this.CyWizard_VisibleChanged);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.CyWizard_Closing);
			this.Load += new System.EventHandler(this.CyWizard_Load);
			this.cyPanel1.ResumeLayout(false);
			this.cyPanel1.PerformLayout();
			this.panMain.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		
		/// <summary>
		/// On the last page, accepts the finish with Result OK: a modal dialog closes through
		/// btnNext's DialogResult, and a modeless one is closed here. On other pages it advances
		/// one page, which the setter may refuse.
		/// </summary>
		private void btnNext_Click(object sender, EventArgs e)
		{
			if(this.OnLastPage)
			{
				// Reset first so that, without finish args, the close is not marked as accepted.
				userClosing = false;
				if (finDlgEvtArgs != null)
				{
					finDlgEvtArgs.Cancel = false;
					finDlgEvtArgs.Result = DialogResult.OK;
					userClosing = true;
				}
				if (!this.Modal)
				{
					this.Close();
				}
			}
			else
			{
				CurrentPageIndex++;
			}
		}
		//Required by the Designer
		private IContainer components;
		/// <summary>
		/// Holds the current page; its height is what the VisibleChanged handler replaces when
		/// sizing to the largest page.
		/// </summary>
		private Panel panPages;
		private Panel panMain;
		private Button btnCancel;
		private CyPanel cyPanel1;
		private Button btnNext;
		private Label labPageTitle;
		private Label labPageDescription;
		private Button btnPrev;
		private Button btnHelp;
		private ToolTip toolTip1;
		private GroupBox groupBox1;
		#endregion
	}
}
