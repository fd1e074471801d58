/*
 * Carries a DialogResult through an event so that handlers can set it; it starts as Cancel, so a
 * handler that changes nothing leaves Cancel.
 */
using System;
using System.Windows.Forms;

namespace Brivelin.PrilaZo.Windows.Forms
{
    /// <summary>
    /// Summary description for DialogEventArgs.
    /// </summary>
    public class DialogEventArgs : EventArgs
    {
        public DialogEventArgs()
        {
            m_dr = DialogResult.Cancel;
        }

        public DialogResult DialogResult
        {
            get { return m_dr; }
            set { m_dr = value; }
        }

        private System.Windows.Forms.DialogResult m_dr;
    }
}
