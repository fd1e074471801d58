/*
 * Lets a provider add pages to a wizard, reporting through a bool.
 */
using System.Windows.Forms;


namespace Brivelin.CyGUI.Base
{
    public interface ICyWizardPageProvider
    {
        bool AddWizardPages(CyWizardPageArgs args);
    }
}
