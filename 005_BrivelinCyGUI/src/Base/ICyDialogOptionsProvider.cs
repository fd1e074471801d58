/*
 * Exposes dialog options as a PropertyContainer, plus a call to refresh the grid that shows them.
 */
using System.Drawing.Design;

using Brivelin.PrilaZo.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogOptionsProvider
    {
        PropertyContainer Options { get; }

        void UpdateGrid();
    }
}
