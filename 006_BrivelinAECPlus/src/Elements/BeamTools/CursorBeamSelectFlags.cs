/*
 * Bit flags choosing what a beam-selection cursor shows; each value is one bit, so they combine.
 */
using Brivelin.PrilaZo;
using System;

namespace Brivelin.AECPlus.Elements.BeamTools;

[Flags]
public enum CursorBeamSelectFlags
{
    boxed = 1,
    boxArrow = 2,
    boxPlane = 4,
    line = 8,
    plane = 0x10,
    cross = 0x20,
    systemAxis = 0x40,
    systemNodes = 0x80,
    hipBirdMouthFree = 0x100,
    surfaceUnderCursor = 0x200
}
