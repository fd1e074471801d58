/*
 * Bit flags for options of a bar-selection 3D cursor. Each option has its own bit, so options
 * combine, and none (0) means no option is set.
 */
using System;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Controls;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Tools;
using Brivelin.PrilaZo;
using Brivelin.CyMath;

namespace DortaRo.Elements.BarTools
{
	[Flags]
	public enum Cursor3dSelectBarFlags
	{
		boxed = 0x0001,
		boxArrow = 0x0002,
		boxPlane = 0x0004,
		line = 0x0008,
		plane = 0x0010,
		cross = 0x0020,
		systemAxis = 0x0040,
		systemNodes = 0x0080,
		surfaceUnderCursor = 0x0100,
		none = 0
	}
}
