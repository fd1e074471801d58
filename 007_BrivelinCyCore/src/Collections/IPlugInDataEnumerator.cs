/*
 * Enumerator over PlugInData items with MoveNext, Reset and a PlugInData-typed Current.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.PlugIn;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IPlugInDataEnumerator
	{
		PlugInData Current { get; }
		bool MoveNext();
		void Reset();
	}
}
