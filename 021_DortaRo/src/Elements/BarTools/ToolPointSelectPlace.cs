/*
 * Names horizontal (left, center, right) and vertical (top, center, bottom) placement positions.
 * Neither enum is flags, so each value picks exactly one position.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Controls;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using DortaRo.Elements;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.CySolid;

namespace DortaRo.Elements.BarTools
{
	public enum ePlacePosTyp
	{ 
		left, 
		center, 
		right,
	}

	public enum ePlacePosHeightTyp
	{
		top, 
		center, 
		bottom 
	}
}
