/*
 * Declares the handler signature for item border style change events.
 */
namespace Brivelin.CyGUI.Base
{
	public delegate void ItemBorderStyleChangedEventHandler(object sender, ItemBorderStyleChangedEventArgs e);

}
