/*
 * Selects every object of the chosen types within the chosen scope in the document. OnSelectWizard
 * builds a ChooseTypeData and a ChooseScopeData, restored from the copies saved after the last OK
 * finish (or set to all types on the first run), and shows a two-page wizard. When the finish is
 * OK, the scope page has filled ResultingObjects. The handler then saves both data objects,
 * switches the main window to selection mode and passes one Selection per object to the document.
 * The Disposed handler unhooks the handlers and clears the current fields.
 */
#region Using directives
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
#endregion

namespace Brivelin.CyCore.Editing.Wizards
{
    /// <summary>
    /// The logic for the wizard dealing with selecting objects.
    /// </summary>
    public sealed class SelectWizard
    {
        #region Private constructors

        private SelectWizard()
        {
        }

        #endregion

        #region Private fields

        /// <summary>
        /// The data behind the open wizard, read by the finish handler and cleared on dispose.
        /// </summary>
        private static ChooseTypeData _dlgChooseType = null;
        private static ChooseScopeData _dlgChooseScope = null;

        /// <summary>
        /// Choices saved after an OK finish so the next run reopens with them.
        /// </summary>
        private static ChooseTypeData _lastChooseType = null;
        private static ChooseScopeData _lastChooseScope = null;

        #endregion

        #region Public methods

        /// <summary>
        /// Is called when the user clicks the corresponding toolbar button
        /// or menu command.
        /// </summary>
        /// <param name="activeView">The active view.</param>
        /// <param name="parentToolID">The id of the tool that triggered the command.</param>
        public static void OnSelectWizard(IView activeView, Guid parentToolID)
        {
            // Make a list of dialog data.
            _dlgChooseType = new ChooseTypeData();
            // With nothing saved yet, every type from the category dictionary starts ticked.
            if(_lastChooseType != null)
                _dlgChooseType.CopyValuesFrom(_lastChooseType);
            else
                _dlgChooseType.SetDefaults();

            // Starts on the active view's document with ActiveFoil as the scope before any saved
            // values are applied.
            _dlgChooseScope = new ChooseScopeData(activeView.Document);
            if(_lastChooseScope != null)
                _dlgChooseScope.CopyValuesFrom(_lastChooseScope);

            CyDialogDataList dlgList = new CyDialogDataList( null, 2);
            // The type data must be in the list, because CollectResultingObjects finds it there to
            // build its type filter.
            int indChooseType = dlgList.Add(_dlgChooseType);
            dlgList.Add(_dlgChooseScope);

            // Create the wizard and show it.
            CyWizard dlgWizard = new CyWizard();
            dlgWizard.Text = ResourceHelper.GetString("String.CyCore.Editing.Wizards.SelectWizard.SelectObject");
            dlgWizard.FinishedDialog +=new CyFinishDialogEventHandler(OnSelectWizardFinishWizardPage);
            dlgWizard.Disposed += new EventHandler(OnSelectWizardDispose);
            // Selection happens in the FinishedDialog handler, not after ShowDialog returns.
            dlgWizard.ShowDialog(Application.MDIWindow, dlgList);
            // Disposing raises Disposed, which unhooks the handlers and clears the current fields.
            dlgWizard.Dispose();
        }

        #endregion

        #region Private event handlers

        private static void OnSelectWizardDispose(object sender, System.EventArgs e)
        {
            CyWizard dlg = sender as CyWizard;
            if(dlg != null)
            {
                // Fresh delegates to the same static methods compare equal, so the handlers are
                // really removed.
                dlg.FinishedDialog -= new CyFinishDialogEventHandler(OnSelectWizardFinishWizardPage);
                dlg.Disposed -= new EventHandler(OnSelectWizardDispose);
            }

            _dlgChooseType = null;
            _dlgChooseScope = null;
        }

        private static void OnSelectWizardFinishWizardPage(object sender, CyFinishDialogEventArgs e)
        {
            if(e.Result != DialogResult.OK)
                return;
            // Guards against a finish arriving after the fields were cleared.
            if(_dlgChooseType == null || _dlgChooseScope == null)
                return;

            // Save the settings for the next time.
            if(_lastChooseType == null)
                _lastChooseType = new ChooseTypeData(_dlgChooseType);
            else
                _lastChooseType.CopyValuesFrom(_dlgChooseType);
            if(_lastChooseScope == null)
                _lastChooseScope = new ChooseScopeData(_dlgChooseScope);
            else
                _lastChooseScope.CopyValuesFrom(_dlgChooseScope);

            // The saved copy keeps only the settings, not the objects that were found, so the next
            // run starts with an empty result.
            _lastChooseScope.ResultingObjects.Clear();

            // The mode is switched before the new selection is applied to the document.
            Application.MDIParent.SetSelectionMode(true);
            // Each result gets its own Selection built with 0 as its second argument.
            SelectionList selection = new SelectionList();
            // The foreach casts each item to BaseObject, so an item of another IBaseObject type
            // would throw InvalidCastException.
            foreach(BaseObject o in _dlgChooseScope.ResultingObjects)
                selection.Add(new Selection(o,0));

            _dlgChooseScope.Document.SelectObjects(selection, true);
        }

        #endregion
    }
}
