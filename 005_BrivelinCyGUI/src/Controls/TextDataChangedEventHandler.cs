/*
 * Declares the handler signature for events that carry TextDataChangedEventArgs.
 */
namespace Brivelin.CyGUI.Controls
{
	public delegate void TextDataChangedEventHandler(object sender, TextDataChangedEventArgs e);
}
