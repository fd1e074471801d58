/*
 * Declares the handler signature for events that carry ImageChangedEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
    public delegate void ImageChangedEventHandler(object sender, ImageChangedEventArgs e);
}
