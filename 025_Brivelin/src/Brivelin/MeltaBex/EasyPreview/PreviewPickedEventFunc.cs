/*
 * Declares the handler signature for preview pick events: a sender object plus
 * IPreviewObjectPickedEventArgs.
 */
namespace Brivelin.MeltaBex.EasyPreview
{
    public delegate void PreviewPickedEventFunc(object sender, IPreviewObjectPickedEventArgs e);
}
