using System.Windows.Forms;
using Brivelin.CyGUI.Controls;

namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    ///  Represents the method that handles event
    /// </summary>
    public delegate void FileChangedEventHandler(object sender, FileChangedEventArgs e);
}
