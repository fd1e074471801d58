/*
 * Declares the handler signature for events that carry ItemColorChangedEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
	public delegate void ItemColorChangedEventHandler(object sender, ItemColorChangedEventArgs e);

}
