using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using GarmeZo;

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

		internal override Line3 GetLeftWallLine(PlanePN backPlane) { return LeftWallLine(backPlane); }
		internal override Line3 GetRightWallLine(PlanePN backPlane) { return RightWallLine(backPlane); }
		internal override Line3 GetFrontWallLine(PlanePN backPlane) { return FrontWallLine(backPlane); }
		internal override void AddSectionsToStyle(GarmeZoSection parentSection, GarmeZoStyle destination, int dormerIndex)
		{
			AddSections(parentSection, destination, dormerIndex);
		}
	}
}
