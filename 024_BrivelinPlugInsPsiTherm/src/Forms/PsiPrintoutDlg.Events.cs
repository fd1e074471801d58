/*
 * Handles the print options dialog's events.
 */
using System.Windows.Forms;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
   partial class PsiPrintoutDlg
   {
      void _ultraButton1_Click(object sender, System.EventArgs e)
      {
         // The print button sets no DialogResult, so callers must check ContinueToPrint.
         _continueToPrint = true;
         this.Close();
      }

      void PsiPrintoutDlg_Load(object sender, System.EventArgs e)
      {
      }
   }
}
