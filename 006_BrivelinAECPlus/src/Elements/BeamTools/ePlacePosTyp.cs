
/*
 * Horizontal placing reference: left, centre or right, with left the default.
 */
namespace Brivelin.AECPlus.Elements.BeamTools;

public enum ePlacePosTyp
{
    left,
    center,
    right
}
