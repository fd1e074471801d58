/*
 * Declares the handler signature for events that carry PenWidthChangedEventArgs.
 */
namespace Brivelin.CyGUI.Controls
{
	public delegate void PenWidthChangedEventHandler(object sender, PenWidthChangedEventArgs e);

}
