/*
 * Holds the template dialog's constructors and the property a caller uses to read the edited
 * settings back.
 */
using System.Windows.Forms;
using System.Xml.Serialization;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Brivelin.PlugIns.PsiTherm.Elements;

using Brivelin.DalraVel;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
   public partial class PsiPrintoutChoseTemplate : Form
   {
      public PsiPrintoutChoseTemplate()
      {
         InitializeComponent();
      }

      /// <summary>
      /// Clones the caller's settings, so changes made in the dialog reach the caller only if it
      /// reads PsiDetailProps.
      /// </summary>
      public PsiPrintoutChoseTemplate(PsiDetailProperties psiDetailProps)
         : this()
      {
         _psiDetailProps = psiDetailProps.Clone() as PsiDetailProperties;
      }

      public PsiDetailProperties PsiDetailProps
      {
         get
         {
            return _psiDetailProps;
         }
      }

   }
}
