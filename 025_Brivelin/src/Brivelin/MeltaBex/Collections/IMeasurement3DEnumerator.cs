/*
 * Typed forward cursor over Measurement3D values that Reset can restart.
 */
namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Public;
	using System.Security.Permissions;
	
	public interface IMeasurement3DEnumerator {
		Measurement3D Current { get; }
	
		bool MoveNext();
		void Reset();
	}
}
