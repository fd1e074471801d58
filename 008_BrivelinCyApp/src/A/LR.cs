using System.Collections.Generic;
using Infragistics.Win.UltraWinToolbars;

namespace A
{
	/// <summary>
	/// The settings asked for the tools, one a tool key: a later one replaces the earlier.
	/// </summary>
	internal class LR
	{
		private readonly Dictionary<string, ZR> states = new Dictionary<string, ZR>();

		internal void L(ZR state)
		{
			states[state.tool.Key] = state;
		}

		internal ZR L(ToolBase tool)
		{
			ZR state;
			return tool != null && states.TryGetValue(tool.Key, out state) ? state : null;
		}
	}
}
