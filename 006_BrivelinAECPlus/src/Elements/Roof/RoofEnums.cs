/*
 * Roof editing enums: combinable merge-group bit flags, what an edit changes, the shape being
 * dragged, and the kind of element used as a replacement.
 */
using System;

namespace Brivelin.AECPlus.Elements.Roof;

[Flags]
public enum MergeGroupFlags
{
    merged_3D = 1,
    building_extension = 2,
    without_verge_cornice = 4
}

public enum eChangeType
{
    Overhang,
    TileRowCount,
    FirstLathDist
}

public enum eDraggType
{
    rectangle,
    trapezium,
    triangle
}

public enum eReplacementTypes
{
    RoofWindow,
    Rafter,
    TiePiece,
    None
}
