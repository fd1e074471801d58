/*
 * Defines a bit-flag set of 3D cursor display options, each with its own bit so they combine with
 * |, plus alias names mapped onto existing values.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyGUI.Controls;

namespace DortaRo.Common.Tools
{
	[Flags]
	public enum Cursor3dUniversalFlags
	{
		surfaceUnderCursor = 0x0001,
		barEle = 0x0002,
		crosswire = 0x0004,
		polygon = 0x0008,
		rect = 0x0010,
		barEleWireframe = 0x0020,
		barEleArrowOnEnd = 0x0040,
		edgeUnderCursor = 0x0080,
		edgeAndParaEdge = 0x0100,
		edgeAndPlumbEdge = 0x0200,
		barEleTwoPoints = 0x0400,
		noRubberBand = 0x0800,
		roofUnderCursor = 0x1000,
		crossWireBox = 0x2000,
		crossWireBoxWithoutCoordinateSymbol = 0x4000,
		/// <summary>
		/// Many aliases below equal none (0), so (flags &amp; Hide) == Hide is true for any flags
		/// and OR-ing them adds nothing, while Plane, Point and ShowCoordinateSystem each stand for
		/// a single bit.
		/// </summary>
		none = 0,
		// names of another version 010 uses
		None = none,
		Hide = none,
		ShowMouse = none,
		Show = none,
		Show1P = none,
		ShowLastTransferedPoint = none,
		LevelCursor = none,
		ProjectToPlane = none,
		SnapOff = none,
		Plane = surfaceUnderCursor,
		E_CURSOR3DUNIVERSAL_FACE = surfaceUnderCursor,
		Point = crosswire,
		E_CURSOR3DUNIVERSAL_POINT = crosswire,
		ShowCoordinateSystem = crossWireBox
	}
}
