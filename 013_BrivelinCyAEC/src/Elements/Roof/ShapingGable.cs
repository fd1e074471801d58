namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Gable dormer: gable front with hipped sides.
	/// </summary>
	internal class ShapingGable : DormerShaping
	{
		internal ShapingGable(DormerBaseProperties properties) : base(properties)
		{
			mShape = new GableDormerShape(properties);
		}
	}
}
