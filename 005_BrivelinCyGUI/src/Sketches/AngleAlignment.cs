/*
 * Alignment members with explicit values 0, 90, 180 and 270, so a cast to int gives these numbers
 * rather than declaration positions.
 */
namespace Brivelin.CyGUI.Sketches
{
	public enum AngleAlignment
	{
        Horizontal = 0,
        HorizontalRight = 180,
        Vertical = 270,
        VerticalDown = 90
	}
}
