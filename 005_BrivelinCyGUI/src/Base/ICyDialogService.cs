using System;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
    /// <summary>
    /// Provides basic methods to create and manage a custom dialog
    /// </summary>
    public interface ICyDialogService
    {
        /// <summary>
        /// Gets the dialog type
        /// </summary>
        Type DialogType { get; }

        /// <summary>
        /// Gets the dialog title
        /// </summary>
        string DialogTitle { get; }

        /// <summary>
        /// Shows the dialog
        /// </summary>
        DialogResult ShowDialog();

        /// <summary>
        /// Shows the dialog
        /// </summary>
        DialogResult ShowDialog(IWin32Window owner);

        /// <summary>
        /// Shows the dialog
        /// </summary>
        DialogResult ShowDialog(IWin32Window owner, DialogCreateFlags createFlags);
    }
}
