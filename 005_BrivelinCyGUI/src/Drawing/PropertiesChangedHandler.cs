/*
 * Declares the handler signature for property change events, with PropertiesPreviewEventArgs.
 */
namespace Brivelin.CyGUI.Drawing
{
	public delegate void PropertiesChangedEventHandler(object sender, PropertiesPreviewEventArgs e);
}
