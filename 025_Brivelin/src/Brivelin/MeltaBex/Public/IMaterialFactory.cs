/*
 * Declares a named factory whose CreateMaterial returns an IMaterial.
 */
namespace Brivelin.MeltaBex.Public
{
	public interface IMaterialFactory
	{
		string Name { get; }
		IMaterial CreateMaterial();
	}
}
