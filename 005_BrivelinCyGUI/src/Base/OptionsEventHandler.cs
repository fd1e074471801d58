/*
 * Declares the handler signature for events that carry OptionsEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
	public delegate void OptionsEventHandler(object sender, OptionsEventArgs e);
}
