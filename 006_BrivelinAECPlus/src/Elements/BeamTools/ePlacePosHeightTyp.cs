/*
 * Vertical placing reference: top is 0 and the default, centre 1, bottom 2.
 */
namespace Brivelin.AECPlus.Elements.BeamTools;

public enum ePlacePosHeightTyp
{
    bottom = 2,
    center = 1,
    top = 0
}
