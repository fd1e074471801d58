using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using GarmeZo;

namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Hip dormer: hipped front and hipped sides.
	/// </summary>
	internal class ShapingHip : DormerShaping
	{
		internal ShapingHip(DormerBaseProperties properties) : base(properties)
		{
			mShape = new HippedDormerShape(properties);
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
