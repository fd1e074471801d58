/*
 * Gives an object a settable link to the dialog object it belongs to.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogFellowObject
    {   
        ICyDialogObject ParentDialogObject { get; set; }

    }
}
