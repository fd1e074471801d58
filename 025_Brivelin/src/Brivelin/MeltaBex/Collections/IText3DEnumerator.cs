/*
 * Declares a typed Text3D enumerator: Current, MoveNext to advance and Reset to restart.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections
{
	public interface IText3DEnumerator
	{
		Text3D Current { get; }
		bool MoveNext();
		void Reset();
	}
}
