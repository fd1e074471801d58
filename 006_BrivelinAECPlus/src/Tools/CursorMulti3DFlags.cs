/*
 * Bit flags choosing what a 3D multi cursor draws and detects, such as beams, cross wires,
 * polygons, rectangles, edges and the roof under the cursor. Each value is one bit and none is
 * zero, so they combine with bitwise OR.
 */
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex;
using System;
using System.Windows.Forms;

namespace Brivelin.AECPlus.Tools;

[Flags]
public enum CursorMulti3DFlags
{
    surfaceUnderCursor = 1,
    beam = 2,
    crosswire = 4,
    polygon = 8,
    rect = 0x10,
    beamWireframe = 0x20,
    beamArrowOnEnd = 0x40,
    edgeUnderCursor = 0x80,
    edgeAndParaEdge = 0x100,
    edgeAndPlumbEdge = 0x200,
    beamTwoPoints = 0x400,
    noRubberBand = 0x800,
    roofUnderCursor = 0x1000,
    crossWireBox = 0x2000,
    none = 0
}
