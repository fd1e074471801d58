namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Shed dormer: shed front with gable sides.
	/// </summary>
	internal class ShapingShed : DormerShaping
	{
		internal ShapingShed(DormerBaseProperties properties) : base(properties)
		{
			mShape = new ShedDormerShape(properties);
		}
	}
}
