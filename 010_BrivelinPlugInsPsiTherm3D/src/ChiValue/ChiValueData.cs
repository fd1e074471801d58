using System.Windows.Forms;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;

namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
    /// <summary>
    /// The data of the chi-value wizard for one detail: the U-value and psi-value rows its pages
    /// edit (a page copies them in when they hold more rows than its table, and writes its table
    /// back).
    /// </summary>
    internal class ChiValueData
    {
        private readonly PsiDetail3DElement detail;
        private readonly UValueList uValues = new UValueList();
        private readonly PsiValueList psiValues = new PsiValueList();

        public ChiValueData(PsiDetail3DElement detail)
        {
            this.detail = detail;
            // The wizard starts from the rows stored with the detail.
            if (detail != null && detail.DetailProps != null)
            {
                uValues.CopyValuesFrom(detail.DetailProps.ChiUValueList);
                psiValues.CopyValuesFrom(detail.DetailProps.ChiPsiValueList);
            }
        }

        public PsiDetail3DElement Detail
        {
            get { return detail; }
        }

        public UValueList UValues
        {
            get { return uValues; }
        }

        public PsiValueList PsiValues
        {
            get { return psiValues; }
        }

        /// <summary>
        /// The wizard data of the form the control is on, null when it is on no wizard form.
        /// </summary>
        public static ChiValueData GetFromControl(Control control)
        {
            for (Control c = control; c != null; c = c.Parent)
            {
                IChiValueForm form = c as IChiValueForm;
                if (form != null)
                    return form.Data;
            }
            return null;
        }
    }
}
