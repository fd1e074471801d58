/*
 * Declares a typed ITexture enumerator: Current, MoveNext to advance and Reset to restart.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections
{
	public interface ITextureEnumerator
	{
		ITexture Current { get; }
		bool MoveNext();
		void Reset();
	}
}
