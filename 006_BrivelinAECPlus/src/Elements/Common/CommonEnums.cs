using System;

namespace Brivelin.AECPlus.Elements.Common;

/// <summary>
/// Bit flags recording which manual changes were made to a component; these can be combined.
/// </summary>
[Flags]
public enum ComponentManuelFlags
{
    geometrical = 1,
    material = 2,
    rotated = 4,
    transformed = 8,
    copied = 0x10,
    removed_CNC = 0x20
}

public enum eWallOrientation
{
    left,
    middle,
    right
}
