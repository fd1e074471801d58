/*
 * Deletes every object of the chosen types within the chosen scope. OnDeleteWizard builds a
 * ChooseTypeData and a ChooseScopeData, seeded from the copies saved after the last OK finish (or
 * with all types on the first run), and shows a two-page wizard. When the finish is OK, the scope
 * page has already filled ResultingObjects. The handler then saves both data objects for next
 * time, drops any object whose IsMutableBy(Modifications.Delete) is false, and removes the rest
 * from the document as one undo item. The current data lives in static fields from the start of
 * the call until the Disposed handler clears them.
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
    /// The logic for the wizard dealing with deleting objects.
    /// </summary>
    public sealed class DeleteWizard
    {
        #region Private constructors

        private DeleteWizard()
        {
        }

        #endregion

        #region Private fields

        /// <summary>
        /// The data shown in the open wizard; the finish handler reads these, and dispose clears
        /// them.
        /// </summary>
        private static ChooseTypeData _dlgChooseType = null;
        private static ChooseScopeData _dlgChooseScope = null;

        /// <summary>
        /// Copies kept across runs so the next wizard starts with the previous choices; these are
        /// written only on an OK finish.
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
        public static void OnDeleteWizard(IView activeView, Guid parentToolID)
        {
            // Make a list of dialog data.
            _dlgChooseType = new ChooseTypeData();
            // On the first run there is nothing saved, so SetDefaults fills the list with every
            // type from the category dictionary.
            if(_lastChooseType != null)
                _dlgChooseType.CopyValuesFrom(_lastChooseType);
            else
                _dlgChooseType.SetDefaults();

            // Built for the active view's document with ActiveFoil as the scope and that
            // document's foil list, before any saved values are applied.
            _dlgChooseScope = new ChooseScopeData(activeView.Document);
            if(_lastChooseScope != null)
                _dlgChooseScope.CopyValuesFrom(_lastChooseScope);

            CyDialogDataList dlgList = new CyDialogDataList( null, 2);
            // The type data is added to the list alongside the scope data, because
            // ChooseScopeData.CollectResultingObjects looks up a ChooseTypeData among its dialog
            // data objects and returns false without one.
            dlgList.Add(_dlgChooseType);
            int indAssignAll = dlgList.Add(_dlgChooseScope);

            // Create the wizard and show it.
            CyWizard dlgWizard = new CyWizard();
            dlgWizard.Text = ResourceHelper.GetString("String.CyCore.Editing.Wizards.DeleteWizard.DeleteObject");
            dlgWizard.FinishedDialog +=new CyFinishDialogEventHandler(OnDeleteWizardFinishWizardPage);
            dlgWizard.Disposed += new EventHandler(OnDeleteWizardDispose);
            // Deletion happens in the FinishedDialog handler; the result of ShowDialog is not
            // checked here.
            dlgWizard.ShowDialog(Application.MDIWindow, dlgList);
            // Disposing raises Disposed, which unhooks the handlers and clears the two current
            // fields.
            dlgWizard.Dispose();
        }

        #endregion

        #region Private event handlers

        private static void OnDeleteWizardDispose(object sender, System.EventArgs e)
        {
            CyWizard dlg = sender as CyWizard;
            if(dlg != null)
            {
                // Unhooking with fresh delegates works because delegates to the same static method
                // compare equal.
                dlg.FinishedDialog -= new CyFinishDialogEventHandler(OnDeleteWizardFinishWizardPage);
                dlg.Disposed -= new EventHandler(OnDeleteWizardDispose);
            }

            _dlgChooseType = null;
            _dlgChooseScope = null;
        }

        private static void OnDeleteWizardFinishWizardPage(object sender, CyFinishDialogEventArgs e)
        {
            if(e.Result != DialogResult.OK)
                return;
            // Guards against a finish arriving after dispose has cleared the fields.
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

            // Clearing the saved copy stops the next run from starting with old objects. When the
            // copy comes from the copy constructor, it holds a clone of the list, so this does not
            // empty the list that is about to be deleted.
            _lastChooseScope.ResultingObjects.Clear();
            // Locked objects are gathered first and removed afterwards, because removing them
            // inside the foreach would change the list being enumerated; for example, from 4
            // results with 1 that cannot be deleted, 3 are removed from the document.
            BaseObjectCollList nonDeleteables = new BaseObjectCollList();
            foreach(IBaseObject o in _dlgChooseScope.ResultingObjects)
            {
                if(!o.IsMutableBy(Modifications.Delete))
                    nonDeleteables.Add(o);
            }

            // Objects left out here stay in the document without any message to the user.
            foreach(IBaseObject o in nonDeleteables)
                _dlgChooseScope.ResultingObjects.Remove(o);

            // Delete the resulting objects.
            _dlgChooseScope.Document.Remove(_dlgChooseScope.ResultingObjects, Document.UndoMode.CreateItem);

            // Runs after the removal call has returned.
            Application.MDIParent.SetSelectionMode(true);
        }

        #endregion
    }
}
