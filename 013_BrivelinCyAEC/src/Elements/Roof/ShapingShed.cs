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

		internal override Line3 GetLeftWallLine(PlanePN backPlane) { return LeftWallLine(backPlane); }
		internal override Line3 GetRightWallLine(PlanePN backPlane) { return RightWallLine(backPlane); }
		internal override Line3 GetFrontWallLine(PlanePN backPlane) { return FrontWallLine(backPlane); }
		internal override void AddSectionsToStyle(GarmeZoSection parentSection, GarmeZoStyle destination, int dormerIndex)
		{
			AddSections(parentSection, destination, dormerIndex);
		}
	}
}
