/*
 * Typed enumerator whose Current returns ToolsData instead of object.
 */
#region Using directives


#endregion //Using directives


namespace Brivelin.CyCore.PlugIn
{
	public interface IToolsDataEnumerator
	{
		ToolsData Current { get; }
		bool MoveNext();
		void Reset();
	}
}
