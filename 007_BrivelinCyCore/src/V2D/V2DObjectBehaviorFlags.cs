using System;


namespace Brivelin.CyCore.V2D
{

	/// <summary>
	/// Each value is a single bit, so values can be combined with OR, tested with AND, and new
	/// members must take the next unused bit.
	/// </summary>
	[Flags]
	public enum V2DObjectBehaviorFlags : uint
	{
		None					= 0x0000,
		/// <summary>
		/// An object inserted without Visible is not drawn, even if it is Selectable or Snapable.
		/// </summary>
		Visible					= 0x0001,
		Selectable				= 0x0002,
		Snapable				= 0x0004,
		Infinite				= 0x0008,
		DrawSelectedOnly		= 0x0010,
		SupportObject			= 0x0020,
		DrawHighlightedOnly		= 0x0040,
		DrawAlwaysNormal		= 0x0080,
		DontSaveToSymbol		= 0x0100,
		DontCursorLines			= 0x0200,
		OnPlane					= 0x0400,
		UseFill					= 0x0800
	}

}
