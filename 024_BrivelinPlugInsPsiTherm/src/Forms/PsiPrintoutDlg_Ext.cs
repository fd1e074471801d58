/*
 * Exposes the print options dialog's controls as typed properties. A caller sets them before
 * showing the dialog and reads them back afterwards, once ContinueToPrint confirms the user chose
 * to print.
 */
using System.Windows.Forms;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
   public partial class PsiPrintoutDlg : Form
   {
      public PsiPrintoutDlg()
      {
         InitializeComponent();
      }

      /// <summary>
      /// True only after the print button was clicked.
      /// </summary>
      public bool ContinueToPrint
      {
         get
         {
            return _continueToPrint;
         }
      }

      public bool PrintWithDataSheet
      {
         get
         {
            return _ultraCheckEditor1.Checked;
         }

         set
         {
            _ultraCheckEditor1.Checked = value;
         }
      }

      public bool PrintWithInputData
      {
         get
         {
            return _ultraCheckEditor2.Checked;
         }

         set
         {
            _ultraCheckEditor2.Checked = value;
         }
      }

      public bool PrintWithCalcProtocol
      {
         get
         {
            return _ultraCheckEditor3.Checked;
         }

         set
         {
            _ultraCheckEditor3.Checked = value;
         }
      }

      /// <summary>
      /// Casts the editor's value to int. Its range is set up as 0 decimals with a maximum of 1999.
      /// </summary>
      public int PrintStartNumber
      {
         get
         {
            return ((int)_numericEditor1.Value);
         }

         set
         {
            _numericEditor1.Value = value;
         }
      }

      /// <summary>
      /// Casts the text editor's value to string. The cast returns null if the value is null.
      /// </summary>
      public string PrintPageUnitText
      {
         get
         {
            return ((string)_ultraTextEditor2.Value);
         }

         set
         {
            _ultraTextEditor2.Value = value;
         }
      }

   }
}
