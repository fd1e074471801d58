/*
 * Four preview shapes with implicit values 0 to 3, so Sphere is the default value.
 */
namespace Brivelin.MeltaBex.Public
{
	public enum PreviewObjectType
	{
		Sphere,
		Cylinder,
		Box,
		Torus
	};
}
