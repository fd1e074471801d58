/*
 * Small dialog that edits a GuideToolData's parallel distance through one length-valued numeric
 * editor, copying in either direction when UpdateDialogData is called.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Guides {
    public class GuideDistanceDialog : CyDialog {
        private NumericEditor _numNumber;
        private Label _labShortcutKeyMove;
        private Container components;

        public GuideDistanceDialog() : base(DialogCreateFlags.TitleBar | DialogCreateFlags.ShowInitially) {
            InitializeComponent();
            initiallyFocusedControl = _numNumber;
            // Editor changes are reported through the base dialog's changing and changed handlers.
            _numNumber.ValueChanging += OnDialogChanging;
            _numNumber.ValueChanged += OnDialogChanged;
        }
        protected override void Dispose(bool disposing) {
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData) {
            // Guard: a call made while an update is in progress returns NoOperation and touches
            // neither the data nor the editor.
            if (updatingDialogData) { return UpdateDialogDataResult.NoOperation; }

            GuideToolData a = Data as GuideToolData;
            if (a == null) { return UpdateDialogDataResult.DataTypeInvalid; }

            updatingDialogData = true;
            UpdateDialogDataResult c;
            // true copies the editor value into ParallelDistance; false loads ParallelDistance
            // into the editor.
            if (updateDialogData) {
                a.ParallelDistance = _numNumber.Value;
                c = UpdateDialogDataResult.DataValidated;
            }
            else {
                _numNumber.Value = a.ParallelDistance;
                c = UpdateDialogDataResult.DialogUpdated;
            }
            updatingDialogData = false;
            return c;
        }

        /// <summary>
        /// The editor starts at 1 and is typed as a length; layout and texts come from the dialog's
        /// resources.
        /// </summary>
        private void InitializeComponent() {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(GuideDistanceDialog));
            _numNumber = new NumericEditor();
            _labShortcutKeyMove = new Label();
            ((ISupportInitialize)_numNumber).BeginInit();
            SuspendLayout();
            _numNumber.BackColor = Color.Transparent;
            resources.ApplyResources(_numNumber, "_numNumber");
            _numNumber.Name = "_numNumber";
            _numNumber.Value = 1;
            _numNumber.ValueType = NumericValueType.Length;
            resources.ApplyResources(_labShortcutKeyMove, "_labShortcutKeyMove");
            _labShortcutKeyMove.Name = "_labShortcutKeyMove";
            resources.ApplyResources(this, "$this");
            Controls.Add(_labShortcutKeyMove);
            Controls.Add(_numNumber);
            Name = "GuideDistanceDialog";
            Controls.SetChildIndex(_numNumber, 0);
            Controls.SetChildIndex(_labShortcutKeyMove, 0);
            ((ISupportInitialize)_numNumber).EndInit();
            ResumeLayout(false);
            PerformLayout();

        }
    }
}
