/*
 * Lists object kinds; NotSpecified comes first, so it is the value 0 and the default of any unset
 * field of this type.
 */
namespace Brivelin.MeltaBex.Files
{
    public enum CygObjectType { NotSpecified, Window, Door, RoofWindow, Part, Material, Mesh, HE, HI }
}
