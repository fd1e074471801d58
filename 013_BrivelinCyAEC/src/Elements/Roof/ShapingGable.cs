using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using GarmeZo;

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

		internal override Line3 GetLeftWallLine(PlanePN backPlane) { return LeftWallLine(backPlane); }
		internal override Line3 GetRightWallLine(PlanePN backPlane) { return RightWallLine(backPlane); }
		internal override Line3 GetFrontWallLine(PlanePN backPlane) { return FrontWallLine(backPlane); }
		internal override void AddSectionsToStyle(GarmeZoSection parentSection, GarmeZoStyle destination, int dormerIndex)
		{
			AddSections(parentSection, destination, dormerIndex);
		}
	}
}
