/*
 * Fills in and refreshes the dialog's three template file-name labels. The labels cover three
 * calculation variants: psi with a single temperature, psi with multiple temperatures, and f with
 * a single temperature. The buttons let the user pick a different template for one variant or
 * clear all of them. After any change, HandleLoad is run again so the labels show the current
 * state of _psiDetailProps.
 */
using System.Windows.Forms;
using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
   partial class PsiPrintoutChoseTemplate
   {
      void PsiPrintoutChoseTemplate_Load(object sender, System.EventArgs e)
      {
         this.HandleLoad();
      }

      /// <summary>
      /// Works on a clone so that setting CalcType and CalcWithMultiTemp does not change the
      /// settings the dialog returns. The same clone is reused for all three lookups, so each block
      /// sets both fields again.
      /// </summary>
      void HandleLoad()
      {
         PsiDetailProperties psiDetailProps_1 = (_psiDetailProps.Clone() as PsiDetailProperties);
         psiDetailProps_1.CalcType = ePsiThermTypeOfCalculation.psiValue;
         psiDetailProps_1.CalcWithMultiTemp = false;
         string part_1 = FuExport.PsiExportController.GetFilenameToPrintForPage3(psiDetailProps_1);
         _ultraLabel5.Text = part_1;

         // Second variant: psi with multiple temperatures, shown in _ultraLabel7.
         psiDetailProps_1.CalcType = ePsiThermTypeOfCalculation.psiValue;
         psiDetailProps_1.CalcWithMultiTemp = true;
         string part_2 = FuExport.PsiExportController.GetFilenameToPrintForPage3(psiDetailProps_1);
         _ultraLabel7.Text = part_2;

         // Third variant: f value with a single temperature, shown in _ultraLabel8.
         psiDetailProps_1.CalcType = ePsiThermTypeOfCalculation.fValue;
         psiDetailProps_1.CalcWithMultiTemp = false;
         string part_3 = FuExport.PsiExportController.GetFilenameToPrintForPage3(psiDetailProps_1);
         _ultraLabel8.Text = part_3;
      }

      /// <summary>
      /// Lets the user pick another template for psi with a single temperature. If
      /// ChoseOtherTemplate returns false, nothing is changed and the labels are not refreshed.
      /// </summary>
      void _ultraButton1_Click(object sender, System.EventArgs e)
      {
         if (!FuExport.PsiExportController.ChoseOtherTemplate(
            ePsiThermTypeOfCalculation.psiValue, false, _psiDetailProps))
         {
            return;
         }
         this.HandleLoad();
      }

      /// <summary>
      /// Same as the first button, but for the psi-with-multiple-temperatures variant.
      /// </summary>
      void _ultraButton5_Click(object sender, System.EventArgs e)
      {
         if (!FuExport.PsiExportController.ChoseOtherTemplate(
            ePsiThermTypeOfCalculation.psiValue, true, _psiDetailProps))
         {
            return;
         }
         this.HandleLoad();
      }

      /// <summary>
      /// Same again, for the f-value single-temperature variant.
      /// </summary>
      void _ultraButton6_Click(object sender, System.EventArgs e)
      {
         if (!FuExport.PsiExportController.ChoseOtherTemplate(
            ePsiThermTypeOfCalculation.fValue, false, _psiDetailProps))
         {
            return;
         }
         this.HandleLoad();
      }

      /// <summary>
      /// Clears all three stored template file names to empty strings, then refreshes the labels to
      /// show whatever GetFilenameToPrintForPage3 returns for the empty settings.
      /// </summary>
      void _ultraButton7_Click(object sender, System.EventArgs e)
      {
         if (null == _psiDetailProps)
         {
            return;
         }
         _psiDetailProps.PrintTemplateFilenamePsi = "";
         _psiDetailProps.PrintTemplateFilenameL2DMat = "";
         _psiDetailProps.PrintTemplateFilenamefRSI = "";
         this.HandleLoad();
      }
   }
}
