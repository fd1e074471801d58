/*
 * Bit flags that combine with OR; each nonzero value occupies its own bit.
 */
using System;

namespace Brivelin.CyCatalog
{
	[Flags]
	public enum CatalogToolbarFlags
	{
		None			= 0,
		NoAEC			= 1,
		NoObjects		= 2,
		NoTextures		= 4,
		NoMaterials		= 16,
		NoGraphics2D	= 32,
		NoProducer		= 64,
		NoArchitects	= 128
	}
}
