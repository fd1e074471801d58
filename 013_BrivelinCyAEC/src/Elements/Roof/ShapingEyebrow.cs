namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Eyebrow dormer: shed front with eyebrow wings.
	/// </summary>
	internal class ShapingEyebrow : DormerShaping
	{
		internal ShapingEyebrow(DormerBaseProperties properties) : base(properties)
		{
			mShape = new EyebrowDormerShape(properties);
		}
	}
}
