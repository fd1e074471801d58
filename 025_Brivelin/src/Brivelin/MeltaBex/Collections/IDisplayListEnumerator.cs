/*
 * Typed forward cursor over IDisplayList items that Reset can restart.
 */
namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Public;

	public interface IDisplayListEnumerator {
		IDisplayList Current { get; }
		bool MoveNext();
		void Reset();
	}
}
