/*
 * Typed, disposable forward cursor over ColoredLine3 values that Reset can restart.
 */
namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Public;
	using System.Security.Permissions;
	
	public interface IColoredLine3Enumerator : System.IDisposable {
		ColoredLine3 Current { get; }
	
		bool MoveNext();
		void Reset();
	}
}
