using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using GarmeZo;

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

		internal override Line3 T(PlanePN backPlane) { return LeftWallLine(backPlane); }
		internal override Line3 U(PlanePN backPlane) { return RightWallLine(backPlane); }
		internal override Line3 H(PlanePN backPlane) { return FrontWallLine(backPlane); }
		internal override void W(GarmeZoSection parentSection, GarmeZoStyle destination, int dormerIndex)
		{
			AddSections(parentSection, destination, dormerIndex);
		}
	}
}
