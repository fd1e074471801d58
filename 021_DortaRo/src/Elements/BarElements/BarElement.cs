/*
 * Names bar cross-section shapes and representation types. The representation enum is flags, so
 * its values combine: systemAxis | placeAxis is 0x0006. It has no member for 0.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;

using Brivelin.AECPlus.Elements.Common;

namespace DortaRo.Elements.BarElements
{
	public enum eBarCrossSectionType
	{
		rect,
		ellipse,
		doubleT
	}

	[Flags]
	public enum eBarRepresentationType
	{
		noDetailSolid =		0x0001,
		systemAxis =		0x0002,
		placeAxis =			0x0004
	}

}
