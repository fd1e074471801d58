using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using GarmeZo;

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

		internal override Line3 GetLeftWallLine(PlanePN backPlane) { return LeftWallLine(backPlane); }
		internal override Line3 GetRightWallLine(PlanePN backPlane) { return RightWallLine(backPlane); }
		internal override Line3 GetFrontWallLine(PlanePN backPlane) { return FrontWallLine(backPlane); }
		internal override void AddSectionsToStyle(GarmeZoSection parentSection, GarmeZoStyle destination, int dormerIndex)
		{
			AddSections(parentSection, destination, dormerIndex);
		}
	}
}
