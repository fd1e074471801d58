/*
 * Direction values -1 and 1, so a cast to int can serve as a sign multiplier.
 */
namespace Brivelin.CyGUI.Sketches
{
	public enum MoveDirection
	{
        Left  = -1,
        Right =  1
	}
}
