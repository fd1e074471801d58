/*
 * Lets the user tick views of the active view's document and then closes the window of each ticked
 * view. OnCloseViewsWizard builds a ChooseViewsData with every view unticked, keeps it in a static
 * field and shows a one-page wizard. The FinishedDialog handler reads that field, asks for
 * confirmation if any ticked view's foil holds objects, and then closes the ViewForms behind a
 * progress dialog, with IsClosingViews raised during the loop. The Disposed handler unhooks both
 * handlers and clears the field, so the data lives only from the start of the call until the
 * wizard is disposed.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Views;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Editing.Wizards
{
    /// <summary>
    /// The logic for closing one or more views.
    /// </summary>
    public sealed class CloseViewsWizard
    {
        #region Private constructors
        /// <summary>
        /// Private, so the class is used only through its static members.
        /// </summary>
        private CloseViewsWizard()
        {
        }
        #endregion

        #region Private fields

        /// <summary>
        /// Shared by OnCloseViewsWizard and the finish handler; it is null before the first call
        /// and after the wizard is disposed, and the finish handler returns early when it is null.
        /// </summary>
        private static ChooseViewsData _dlgChooseViews = null;

        #endregion

        #region Public fields

        /// <summary>
        /// A flag that is set when the views are being closed, so
        /// ignore reference in WorkSurface.
        /// </summary>
        public static bool IsClosingViews = false;

        #endregion

        #region Public methods

        /// <summary>
        /// Called when the command is chosen.
        /// </summary>
        /// <param name="activeView">The active view.</param>
        /// <param name="parentToolID">The id of the tool that triggered the command.</param>
        public static void OnCloseViewsWizard(IView activeView, Guid parentToolID)
        {
            // Dialog data.
            _dlgChooseViews = new ChooseViewsData(new ViewSelectionList(activeView.Document, null));
            _dlgChooseViews.ViewSelection.SetSelected(-1, false); // Deselect all.

            // Create list of dialog data.
            CyDialogDataList dlgList = new CyDialogDataList( null, 1);
            // The list was created with room for this single data object.
            dlgList.Add(_dlgChooseViews);

            // Create the view output list wizard and show it.
            CyWizard dlgWizard = new CyWizard();
            dlgWizard.Text = ResourceHelper.GetString("String.CyCore.Editing.Wizards.CloseViewsWizard.Close");
            // The handlers are static and read the static field, which holds only one data object
            // at a time.
            dlgWizard.FinishedDialog +=new CyFinishDialogEventHandler(OnCloseViewsWizardFinishWizardPage);
            dlgWizard.Disposed += new EventHandler(OnCloseViewsWizardDispose);
            // The views are closed by the FinishedDialog handler; the dialog result returned here
            // is not used for that.
            DialogResult dlgResult = dlgWizard.ShowDialog(Application.MDIWindow, dlgList);
            // Disposing raises Disposed, which unhooks the handlers and clears _dlgChooseViews.
            dlgWizard.Dispose();
        }

        #endregion

        #region Private event handlers

        private static void OnCloseViewsWizardDispose(object sender, System.EventArgs e)
        {
            CyWizard dlg = sender as CyWizard;
            if(dlg != null)
            {
                // Removal with a new delegate works because delegates compare equal when they have
                // the same target and method, here the same static method.
                dlg.FinishedDialog -= new CyFinishDialogEventHandler(OnCloseViewsWizardFinishWizardPage);
                dlg.Disposed -= new EventHandler(OnCloseViewsWizardDispose);
            }

            _dlgChooseViews = null;
        }

        private static void OnCloseViewsWizardFinishWizardPage(object sender, CyFinishDialogEventArgs e)
        {
            if(e.Result != DialogResult.OK)
                return;
            // Guards against a finish arriving after dispose has cleared the data.
            if(_dlgChooseViews == null)
                return;

            // Ask for confirmation if there are objects in the foil.
            bool oneWithObjects = false;
            // This first pass only decides whether to warn and stops at the first hit; for
            // example, with three ticked views where only the second foil holds 5 objects, the
            // user is asked once and the loop ends at the second view.
            for(int i = 0; i < _dlgChooseViews.ViewSelection.Count; i++)
            {
                IView v = _dlgChooseViews.ViewSelection.GetView(i);
                // A view that is missing its ViewMap or its ViewFoil counts as empty, so it never
                // triggers the warning.
                if(v != null
                    && _dlgChooseViews.ViewSelection.IsSelected(i)
                    && v.ViewMap != null
                    && v.ViewMap.ViewFoil != null
                    && v.ViewMap.ViewFoil.BaseObjectList.Count > 0)
                {
                    oneWithObjects = true;
                    break;
                }
            }
            if(oneWithObjects)
            {
                DialogResult res = MessageBox.Show(
                    Application.MDIWindow,
                    ResourceHelper.GetString("String.CyCore.Editing.Wizards.CloseView.Warn.MoreObjects"),
                    ResourceHelper.GetString("String.CyCore.Editing.Wizards.CloseViewsWizard.Close"),
                    MessageBoxButtons.OKCancel,
                    MessageBoxIcon.Warning);
                // Cancel, or closing the message box, returns before any view is closed or the
                // progress dialog is shown.
                if(res != DialogResult.OK)
                    return;
            }

            // Show a progress dialog.
            CyProgressDialog dlgProgress = new CyProgressDialog();
            dlgProgress.Text = ResourceHelper.GetString("String.CyCore.Editing.Wizards.CloseViewsWizard.Close");
            dlgProgress.OverallText = ResourceHelper.GetString("String.CyCore.Progress.PreparingEntities");
            // The maximum is the number of ticked views, but the value rises only for views that
            // still have a ViewForm, so the bar can stop short of full.
            dlgProgress.OverallMaximum = _dlgChooseViews.ViewSelection.SelectionCount;
            dlgProgress.OverallValue = 0;
            dlgProgress.ShowBothBars = false;
            // The wizard that raised the event becomes the owner when it is a window; otherwise
            // null is passed.
            dlgProgress.Show(sender as IWin32Window);

            try
            {
                // Close all selected views.
                IsClosingViews = true;
                // This second pass walks the same indices and closes only ticked views that have a
                // form.
                for(int i = 0; i < _dlgChooseViews.ViewSelection.Count; i++)
                {
                    IView v = _dlgChooseViews.ViewSelection.GetView(i);
                    if(v != null
                        && _dlgChooseViews.ViewSelection.IsSelected(i)
                        && v.ViewMap != null
                        && v.ViewMap.ViewForm != null)
                    {
                        // Each form is closed while IsClosingViews is true.
                        v.ViewMap.ViewForm.Close();

                        dlgProgress.OverallValue++;
                    }
                }
            }
            finally
            {
                // The finally block resets the flag and closes the progress dialog even if a Close
                // call throws.
                IsClosingViews = false;

                dlgProgress.Close();
            }

            // Reached only when the loop completes without an exception.
            Application.MDIParent.SetSelectionMode(true);
        }
        #endregion
    }
}
