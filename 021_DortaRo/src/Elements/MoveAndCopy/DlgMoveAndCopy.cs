/*
 * Move-and-copy dialog: the inherited X/Y/Z offset boxes plus a copy count that becomes the tool's
 * CntToCopy, with every view redrawn so the preview shows that many copies.
 */
using System;
using System.Windows.Forms;

namespace DortaRo.Elements.MoveAndCopy
{
    public partial class DlgMoveAndCopy : DlgTranslations
    {
        #region Konstruktoren / Initialisierung

        public DlgMoveAndCopy()
            : base()
        {
            InitializeComponent();
        }

        public DlgMoveAndCopy(Tool3DMoveCopyBase theTool)
            : base(theTool)
        {
            InitializeComponent();
        }

        #endregion

        #region Callback-Methoden

        private void B1_Copies_ValueChanged(object sender, EventArgs e)
        {
            // The spinner's 1 to 1000 range keeps this int cast in bounds.
            theTool.CntToCopy = (int)b1_Copies.Value;
            theTool.ShowCursorInAllViews();
        }

        #endregion
    }
}
