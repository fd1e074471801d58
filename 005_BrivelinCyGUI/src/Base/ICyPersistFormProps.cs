/*
 * Pairs stored CyFormProps with the form they belong to, both settable.
 */
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
    public interface ICyPersistFormProps
    {
        CyFormProps FormProps { get; set; }
        Form ParentForm { get; set; }
    }
}
