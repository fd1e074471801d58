/*
 * Combinable bit flags: each named value is one bit, and None is zero.
 */
using System;

namespace Brivelin.CyCore.Cursors
{
	[Flags]
	public enum CursorDrawingFlags
	{
		None			= 0,
		
		DrawCursor3D	= 1,
		DrawCrosswire3D = 1<<1,

		FillFaces3D		= 1<<2,
	}
}
