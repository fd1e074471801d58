namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Arc dormer: gable front with arched wings.
	/// </summary>
	internal class ShapingArc : DormerShaping
	{
		internal ShapingArc(DormerBaseProperties properties) : base(properties)
		{
			mShape = new ArchedDormerShape(properties);
		}
	}
}
