/*
 * There are three text modification kinds, with implicit values starting at zero for Superscript.
 */
namespace Brivelin.CyCore.V2D
{
	public enum V2DTextModificationType
		{
			Superscript,
			Subscript,
			ReScale
		}
}
