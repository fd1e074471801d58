namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Triangle dormer: gable front with triangular wings (the arc dormer's sections, its wings triangles).
	/// </summary>
	internal class ShapingTriangle : DormerShaping
	{
		internal ShapingTriangle(DormerBaseProperties properties) : base(properties)
		{
			mShape = new ArchedDormerShape(properties);
		}

		internal override void SwitchDefinitions()
		{
			SetWingType(eCreaseTyp.WingTriangle);
		}
	}
}
