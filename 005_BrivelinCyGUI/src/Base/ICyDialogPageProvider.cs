/*
 * Lets a provider add pages to a dialog, reporting through a bool.
 */
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogPageProvider
    {
        bool AddDialogPages(CyDialogPageArgs args);
    }
}
