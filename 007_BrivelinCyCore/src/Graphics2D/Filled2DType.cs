namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	/// Shape used for a filled 2D area; None means no fill.
	/// </summary>
	public enum Filled2DType
	{
		None,
		Rect,
		Poly,
		Circle,
		Ellipse,
		Arc
	}
}
