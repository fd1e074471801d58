/*
 * Translation dialog that passes typed relative offsets to a move/copy tool. A change in any box
 * writes all three values into the tool's RelMovements and redraws every view, so the cursor's
 * offset legs follow the input. OK closes the form with DialogResult.OK, and RelMovements then
 * gives the entered values.
 */
using System;
using System.Windows.Forms;

using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using DortaRo.Common;

namespace DortaRo.Elements.MoveAndCopy
{
    public partial class DlgTranslations : Form
    {
        #region Member

        /// <summary>
        /// The tool to update. It stays null with the parameterless constructor or a null argument,
        /// and then box edits affect only the dialog.
        /// </summary>
        protected Tool3DMoveCopyBase theTool = null;

        /// <summary>
        /// Guards the one-time zeroing in DlgMove_Layout.
        /// </summary>
        private bool offsetsReset = false;
        #endregion   // Member

        #region Properties

        #endregion   // Properties

        #region Konstruktoren / Initialisierung

        public DlgTranslations()
        {
            InitializeComponent();
        }

        public DlgTranslations(Tool3DMoveCopyBase theTool)
        {
            InitializeComponent();
            if (theTool != null)
                this.theTool = theTool;
        }

        #endregion

        #region Methoden

        #endregion

        #region Callback-Methoden


        private void DlgRechteFaces_Load(object sender, EventArgs e)
        {

        }

        private void DlgMove_Activated(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The first layout pass resets all three offsets to zero, overriding the designer default of
        /// 1. Later passes, such as on resize, keep entered values.
        /// </summary>
        private void DlgMove_Layout(object sender, LayoutEventArgs e)
        {
            if (offsetsReset)
                return;
            offsetsReset = true;
            b1_NumX.Value = 0.0;
            b2_NumY.Value = 0.0;
            b3_NumZ.Value = 0.0;
        }


        #endregion

        #region Callback-Methoden

        private void B1_NumX_ValueChanged_1(object sender, EventArgs e)
        {
            if (theTool != null)
            {
                // The components are written in place on the tool's existing vector before the
                // redraw.
                theTool.RelMovements.x = b1_NumX.Value;
                theTool.RelMovements.y = b2_NumY.Value;
                theTool.RelMovements.z = b3_NumZ.Value;
                theTool.ShowCursorInAllViews();
            }
        }

        #endregion

        public Vector3 RelMovements
        {
            // Builds a new vector from the boxes on each read, so it reflects their current
            // values, not the tool's.
            get { return new Vector3(b1_NumX.Value, b2_NumY.Value, b3_NumZ.Value);}
        }

        private void B1_Ok_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
            this.Close();
        }


    }
}
