/*
 * Combinable component bit flags, where none is zero and every other value is one bit, and a wall
 * orientation of left, middle or right.
 */
using System;

namespace Brivelin.AECPlus.Elements.Common;

[Flags]
public enum ComponentManuelFlags
{
    geometrical = 1,
    material = 2,
    rotated = 4,
    transformed = 8,
    copied = 0x10,
    removed_CNC = 0x20,
    none = 0,
    Ghost = 0x40,
    barWithFix = 0x80,
    barWithFixAndBoes = 0x100,
    firstPoint1 = 0x200,
    firstPoint24 = 0x400
}

public enum eWallOrientation
{
    left,
    middle,
    right
}
