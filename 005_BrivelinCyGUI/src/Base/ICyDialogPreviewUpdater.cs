/*
 * Forwards preview updates from dialog change arguments to a settable preview provider.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogPreviewUpdater
    {
        ICyDialogPreviewProvider PreviewProvider { get; set; }
        void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs);
    }
}
