/*
 * Three choices; Always is zero and therefore the default value.
 */
#region Using directives


#endregion //Using directives


namespace Brivelin.CyCore.PlugIn
{
	public enum MenuEntryActivation
	{
		Always, 
		SingleTargetObjectSelection,
		MultipleTargetObjectSelection
	}
}
