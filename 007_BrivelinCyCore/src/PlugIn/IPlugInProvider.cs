/*
 * Contract exposing a PlugInDataList and a parameterless LoadPlugIns call.
 */
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore.PlugIn
{
	public interface IPlugInProvider
	{
    PlugInDataList LoadedPlugIns { get; }
    void LoadPlugIns();
	}
}
