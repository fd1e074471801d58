/*
 * Base page control for a wizard that keeps a CyDialogData object in step with the page's
 * controls. The constructor wires the page's own handlers to five of its events. Raising
 * WizardPageChanging marks the data as changing. A following WizardPageChanged or
 * WizardPageMayChanged then calls the overridable UpdateDialogData(true) and, from its result,
 * either notifies the data or marks it invalid. SetDataReference must come before
 * OnInitWizardPage, which loads the page and subscribes it to the data's UpdateDialog event. At
 * close, OnFinishingWizardPage can cancel an OK close of unvalidated data, and
 * OnFinishedWizardPage removes those subscriptions.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Base
{
    public class CyWizardPage : UserControl, ISupportPreInitialize
    {
        private string m_description;
        /// <summary>
        /// Null until SetDataReference is called, and every change handler returns early while it
        /// is null.
        /// </summary>
        private CyDialogData m_data;
        /// <summary>
        /// Never set in this class; while a subclass holds it true, the changing, changed and
        /// may-changed handlers do nothing, so control values written during that time neither mark
        /// the data as changing nor trigger an update.
        /// </summary>
        protected bool updatingDialogData;

        /// <summary>
        /// Only ever cleared here, by PostInitialize; the three pre-init fields are exposed
        /// read-only through ISupportPreInitialize.
        /// </summary>
        protected bool preInitialized;
        protected Size preInitSize;
        protected string preInitText;

        public CyWizardPage()
        {
            // Subscribing in the constructor puts these base handlers first in each invocation
            // list, so OnFinishingDialogPage, for example, sets Cancel before any outside
            // FinishingWizardPage subscriber sees the arguments.
            this.InitWizardPage += new CyInitDialogEventHandler(this.OnInitDialogPage);
            this.FinishingWizardPage += new CyFinishDialogEventHandler(this.OnFinishingDialogPage);
            this.WizardPageChanging += new EventHandler(this.OnWizardPageChanging);
            this.WizardPageChanged += new EventHandler(this.OnWizardPageChanged);
            this.WizardPageMayChanged += new EventHandler(this.OnWizardPageMayChanged);
        }

        #region Properties:
        /// <summary>
        /// Gets or sets the text associated with this control.
        /// </summary>
        [
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Description("The main text that will appear in the wizard to this page."),
        Category("Behavior"),
        Browsable(true)]
        public override string Text
        {
            // Passes straight through to the base; only the designer attributes differ.
            get { return base.Text; }
            set { base.Text = value; }
        }

        /// <summary>
        /// Gets or sets the text of the description for the wizard page.
        /// </summary>
        [
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Description("The sub text that will appear in the wizard to this page."),
        Localizable(true),
        Category("Behavior"),
        Browsable(true)]
        public string Description
        {
            get { return this.m_description; }
            set { this.m_description = value; }
        }

        /// <summary>
        /// Gets the <see cref="CyDialogData"/> for the page.
        /// </summary>
        public CyDialogData Data
        {
            get { return this.m_data; }
        }
        #endregion

        #region Events

        /// <summary>
        /// Occurs before the dialog-page is shown.
        /// </summary>
        [
        Category("CyWizardPage"),
        Description("Occurs before the dialog-page is shown.")]
        public event CyInitDialogEventHandler InitWizardPage;

        /// <summary>
        /// Should be fired when a dialog-page's control-value is changing.
        /// </summary>
        [
        Category("CyWizardPage"),
        Description("Should be fired when a dialog-page's control-value is changing.")]
        public event EventHandler WizardPageChanging;

        /// <summary>
        /// Should be fired when a dialog-page's control-value has changed.
        /// </summary>
        [
        Category("CyWizardPage"),
        Description("Should be fired when a dialog-page's control-value has changed.")]
        public event EventHandler WizardPageChanged;

        /// <summary>
        /// Should be fired when a dialog-page's control-value may have changed.
        /// </summary>
        [
        Category("CyWizardPage"),
        Description("Should be fired when a dialog-page's control-value may have changed.")]
        public event EventHandler WizardPageMayChanged;

        /// <summary>
        /// Raised by OnFinishingWizardPage; handlers may set Cancel on the arguments.
        /// </summary>
        [
        Category("CyWizardPage"),
        Description("Occurs before the dialog-page is closed.")]
        public event CyFinishDialogEventHandler FinishingWizardPage;

        /// <summary>
        /// Raised by OnFinishedWizardPage before the page drops its UpdateDialog subscriptions; the
        /// page has no handler of its own on it.
        /// </summary>
        [
        Category("CyWizardPage"),
        Description("Occurs after the dialog-page is closed.")]
        public event CyFinishDialogEventHandler FinishedWizardPage;

        #endregion
        #region Event-Notification / Event Handlers:
        /// <summary>
        /// Passes false, as OnUpdateDialog does, while the changed path passes true and acts on the
        /// result.
        /// </summary>
        protected virtual void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            UpdateDialogData(false);
        }

        protected virtual void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e)
        {
            if (e.Result != DialogResult.OK)
                return;

            // Called directly rather than through the event, so it commits a pending change before
            // Validated is checked, without notifying outside WizardPageMayChanged subscribers.
            this.OnWizardPageMayChanged(sender, e);
            if (this.Data != null)
            {

                if (!this.Data.Validated)
                {
                    // Block Finishing
                    e.Cancel = true;
                }
            }
        }

        protected void OnWizardPageChanging(object sender, EventArgs e)
        {
            if (this.m_data == null || this.updatingDialogData)
                return;

            // Only sets a flag; the update itself waits for WizardPageChanged or
            // WizardPageMayChanged.
            this.m_data.Changing = true;
        }

        protected virtual void OnWizardPageChanged(object sender, EventArgs e)
        {
            if (this.m_data == null || this.updatingDialogData)
                return;

            // The base UpdateDialogData returns NoOperation, so without an override neither case
            // runs; any other result is ignored as well.
            switch (UpdateDialogData(true))
            {
                case UpdateDialogDataResult.DataValidated:
                    this.m_data.InvokeEvent(DialogDataEventType.UpdateDialog, null, e);
                    break;
                case UpdateDialogDataResult.DataInvalid:
                    // Nothing in this class sets Validated back to true.
                    this.m_data.Validated = false;
                    break;
            }
        }

        protected void OnWizardPageMayChanged(object sender, EventArgs e)
        {
            if (this.m_data == null || this.updatingDialogData)
                return;

            // Acts only after a WizardPageChanging; Changing, MayChanged, MayChanged updates once,
            // because the flag is cleared after the first.
            if (this.m_data.Changing)
            {
                this.OnWizardPageChanged(sender, e);
                this.m_data.Changing = false;
            }
        }

        #endregion
        #region Invocation of Event-Handlers
        /// <summary>
        /// InitWizardPage runs OnInitDialogPage before the subscriptions below exist, so the
        /// initial load does not pass through OnUpdateDialog.
        /// </summary>
        internal virtual void OnInitWizardPage(CyInitDialogEventArgs cda)
        {
            if (this.InitWizardPage != null)
                this.InitWizardPage(this, cda);

            if (cda.Data != null)
            {
                // The single Data object is subscribed even when it is not this page's m_data.
                cda.Data.UpdateDialog += new CyUpdateDialogEventHandler(this.OnUpdateDialog);
            }
            if (cda.DataList != null)
            {
                // List entries are subscribed only when equal to m_data; null entries are skipped,
                // and a non-null entry that is not a CyDialogData makes the foreach cast throw.
                foreach (CyDialogData data in cda.DataList)
                    if (data != null)
                    {
                        if (data == this.m_data)
                        {
                            data.UpdateDialog += new CyUpdateDialogEventHandler(this.OnUpdateDialog);
                        }
                    }
            }
            
            // Each inner list is scanned the same way; m_data appearing several times is
            // subscribed once per appearance.
            if (cda.DataLists != null)
            {
                foreach (IList list in cda.DataLists)
                    foreach (CyDialogData data in list)
                        if (data != null)
                        {
                            if (data == this.m_data)
                            {
                                data.UpdateDialog += new CyUpdateDialogEventHandler(this.OnUpdateDialog);
                            }
                        }
            }

        }

        internal virtual void OnFinishingWizardPage(CyFinishDialogEventArgs e)
        {
            if (this.FinishingWizardPage != null)
                this.FinishingWizardPage(this, e);
        }

        internal virtual void OnFinishedWizardPage(CyFinishDialogEventArgs e)
        {
            if (this.FinishedWizardPage != null)
                this.FinishedWizardPage(this, e);

            // Mirrors OnInitWizardPage: each -= with a fresh delegate removes one earlier
            // subscription, since delegates compare by target and method, so the same arguments
            // must be passed here as at init for the counts to balance.
            if (e.Data != null)
            {
                e.Data.UpdateDialog -= new CyUpdateDialogEventHandler(this.OnUpdateDialog); ;
            }
            if (e.DataList != null)
            {
                foreach (CyDialogData data in e.DataList)
                    if (data != null)
                    {
                        if (data == this.m_data)
                        {
                            data.UpdateDialog -= new CyUpdateDialogEventHandler(this.OnUpdateDialog); ;
                        }
                    }
            }

            if (e.DataLists != null)
            {
                foreach (IList list in e.DataLists)
                    foreach (CyDialogData data in list)
                        if (data != null)
                        {
                            if (data == this.m_data)
                            {
                                data.UpdateDialog -= new CyUpdateDialogEventHandler(this.OnUpdateDialog); ;
                            }
                        }
            }
        }

        /// <summary>
        /// The four page-switch hooks are empty, so overrides need not call the base; the arguments
        /// carry both pages and a Cancel flag.
        /// </summary>
        public virtual void OnPageActivating(CyWizard sender, CyWizardPageSelectionCancelEventArgs cea)
        {
        }

        public virtual void OnPageActivated(CyWizard sender, CyWizardPageSelectionCancelEventArgs cea)
        {
        }

        public virtual void OnPageDeactivating(CyWizard sender, CyWizardPageSelectionCancelEventArgs cea)
        {
        }

        public virtual void OnPageDeactivated(CyWizard sender, CyWizardPageSelectionCancelEventArgs cea)
        {
        }

        /// <summary>
        /// Do not call this method directly, it is used internally.
        /// </summary>
        /// <param name="workData"></param>
        public void SetDataReference(CyDialogData workData)
        {
            // Only stores the reference; subscribing to the data happens in OnInitWizardPage.
            this.m_data = workData;
        }

        /// <summary>
        /// Do not call this method directly, it is used internally.
        /// </summary>
        internal void ExplicitWizardPageMayChanged()
        {
            // The null EventArgs reaches OnWizardPageChanged and the data's InvokeEvent unchanged.
            this.OnWizardPageMayChanged(this, null);
        }
        #endregion


        /// <summary>
        /// Called with true after a change, where the result chooses between notifying and
        /// invalidating the data, and with false on init and on UpdateDialog, where the result is
        /// ignored.
        /// </summary>
        protected virtual UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            return UpdateDialogDataResult.NoOperation;
        }

        protected virtual void OnUpdateDialog(object sender, CyUpdateDialogEventArgs e)
        {
            // Runs whenever a subscribed data object raises UpdateDialog, until
            // OnFinishedWizardPage unsubscribes.
            UpdateDialogData(false);
        }

        #region ISupportPreInitialize Members

        public bool PreInitialized
        {
            get { return this.preInitialized; }
        }

        public Size PreInitSize
        {
            get { return this.preInitSize; }
        }

        public string PreInitText
        {
            get { return this.preInitText; }
        }

        /// <summary>
        /// Overrides should call the base so PreInitialized reads false afterwards.
        /// </summary>
        public virtual void PostInitialize()
        {
            this.preInitialized = false;
        }

        #endregion
    }

}
