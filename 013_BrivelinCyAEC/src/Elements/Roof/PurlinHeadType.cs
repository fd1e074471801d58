/*
 * Enumerates purlin head shapes; ORTHOGONAL is pinned to zero and is the fallback when a stored
 * default is null.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using GarmeZo;


namespace Brivelin.CyAEC.Elements.Roof
{
	public enum PurlinHeadType
	{
		PURLIN_ORTHOGONAL = 0,
		PURLIN_VERTICAL,
		PURLIN_HORIZONTAL,
		AngledCut,
		Circle1
	}
}
