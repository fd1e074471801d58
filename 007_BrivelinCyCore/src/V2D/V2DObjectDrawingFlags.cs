/*
 * These drawing bit flags combine, so Pale and Highlighted together are 0x0003.
 */
using System;


namespace Brivelin.CyCore.V2D
{
	[Flags]
	public enum V2DObjectDrawingFlags
	{
		None = 0,
		Pale = 0x0001,
		Highlighted = 0x0002	
	}
}
