/// CyDialogPageInterfaces.cs
///
/// A base class for the dialog-page-container / page-page-node system.

using System.Windows.Forms;
using System.Resources;

using Brivelin.PrilaZo;


namespace Brivelin.CyGUI.Base
{
}
