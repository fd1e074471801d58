/*
 * Label display modes: default, never or always.
 */
namespace Brivelin.CyGUI.Controls
{
	public enum LabelVisibility { Default, Never, Always };
}
