/*
 * Eight guide-line kinds; Vertical is zero and so the default value.
 */
namespace Brivelin.CyCore.Guides
{
	public enum GuideLineType
	{
		Vertical,
		Horizontal,
		UserDefined,
		Perpendicular,
		Angular,
		Parallel,
		Central,
		ParallelDistance
	}
}
