namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Hip dormer: hipped front and hipped sides.
	/// </summary>
	internal class ShapingHip : DormerShaping
	{
		internal ShapingHip(DormerBaseProperties properties) : base(properties)
		{
			mShape = new HippedDormerShape(properties);
		}
	}
}
