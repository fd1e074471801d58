/*
 * Dialog that asks for a code and, when finishing, records whether the typed text exactly matches
 * a code taken from configuration. Callers read the outcome through IsAdmin once the dialog has
 * finished.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Base;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Sketches;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    public partial class LogAdminDlg : CyDialog
    {
        /// <summary>
        /// Stays false until OnFinishingDialog runs. Each finish recomputes it, so a later
        /// non-matching entry resets it.
        /// </summary>
        private bool m_IsAdmin = false;
        /// <summary>
        /// Obtained from GlobalConfig under the key LogAdminCode as a field initializer, which runs
        /// before the constructor body and InitializeComponent.
        /// </summary>
        private string m_Logadmincode=GlobalConfig.GetExeConfigValue("LogAdminCode", "21886"); 

        public LogAdminDlg()
        {
            InitializeComponent();
        }

        protected override void OnFinishingDialog(object sender, CyFinishDialogEventArgs e)
        {
            try
            {
                // string.Equals is an exact ordinal comparison, so case and any surrounding spaces
                // in the entry must match.
                if (m_Logadmincode.Equals(textEditorLogAmin.Text))
                {
                    m_IsAdmin = true;
                }
                else
                {
                    m_IsAdmin = false;
                }
            }
            catch (Exception ex)
            {
                // On an exception m_IsAdmin keeps its previous value and the stack trace is
                // logged.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
            // The result is stored before the base finishing logic runs.
            base.OnFinishingDialog(sender, e);
        }

        public bool IsAdmin
        {
            get
            {
                return m_IsAdmin;
            }
        }
    }
}
