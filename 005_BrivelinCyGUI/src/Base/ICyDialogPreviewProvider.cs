/*
 * Supplies a 3D preview. It holds a settable BrivelinPreview and a preview object, creates that
 * object, and updates it from dialog change arguments.
 */
using Brivelin.Preview;

namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogPreviewProvider
    {
        BrivelinPreview Preview3D { get; set; }
        object PreviewObject { get; }
        void CreatePreviewObject();
        void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs);
    }
}
