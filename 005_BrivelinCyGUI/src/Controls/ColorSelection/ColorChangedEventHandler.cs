/*
 * Declares the handler signature for events that carry ColorChangedEventArgs.
 */
namespace Brivelin.CyGUI.Controls.ColorSelection
{
    public delegate void ColorChangedEventHandler(object sender, ColorChangedEventArgs e);
}
