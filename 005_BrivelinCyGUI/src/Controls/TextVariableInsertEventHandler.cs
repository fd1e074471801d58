/*
 * Declares the handler signature for text variable insert events.
 */
namespace Brivelin.CyGUI.Controls
{
	public delegate void TextVariableInsertEventHandler(object sender, TextVariableInsertEventArgs e);

}
