namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Trapezoidal dormer: shed front with trapezoidal wings (the eyebrow dormer's sections, its wings trapezoids).
	/// </summary>
	internal class ShapingTrapezoidal : DormerShaping
	{
		internal ShapingTrapezoidal(DormerBaseProperties properties) : base(properties)
		{
			mShape = new EyebrowDormerShape(properties);
		}

		internal override void SwitchDefinitions()
		{
			SetWingType(eCreaseTyp.WingTrapezoidal);
		}
	}
}
