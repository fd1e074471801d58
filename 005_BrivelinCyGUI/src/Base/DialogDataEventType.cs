/*
 * Names the kinds of dialog data event, numbered 0 to 4 in declaration order.
 */
namespace Brivelin.CyGUI.Base
{
	public enum DialogDataEventType
    {
		UpdateDialog,
        UpdateDialogUI,
        AppliedToObject,
        AppliedToData,
        DialogRequest
    }

}
