/*
 * Five guide shapes; Line is zero and thus the default value.
 */
namespace Brivelin.CyCore.Guides
{
	public enum GuideType
	{
		Line,
		Rectangle,
		Circle,
		Ellipse,
		Arc
	}
}
