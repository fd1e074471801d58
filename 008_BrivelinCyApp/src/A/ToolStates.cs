using System.Collections.Generic;
using Infragistics.Win.UltraWinToolbars;

namespace A
{
	/// <summary>
	/// The settings asked for the tools, one a tool key: a later one replaces the earlier.
	/// </summary>
	internal class ToolStates
	{
		private readonly Dictionary<string, ToolState> states = new Dictionary<string, ToolState>();

		internal void Set(ToolState state)
		{
			states[state.tool.Key] = state;
		}

		internal ToolState Get(ToolBase tool)
		{
			ToolState state;
			return tool != null && states.TryGetValue(tool.Key, out state) ? state : null;
		}
	}
}
