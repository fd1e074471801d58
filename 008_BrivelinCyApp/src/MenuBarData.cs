using System;
using System.Collections.Generic;
using Brivelin.CyCore.PlugIn;
using Infragistics.Win.UltraWinToolbars;

namespace Brivelin.CyApp
{
	/// <summary>
	/// A menu a plug-in put on the menu bar: its id, its pop-up tool and the tools of its entries
	/// with the entry each stands for.
	/// </summary>
	internal class MenuBarData
	{
		public MenuBarData(Guid menuGuid, string menuText, ToolBase menuTool)
		{
			MenuGuid = menuGuid;
			MenuText = menuText;
			MenuTool = menuTool;
		}

		public Guid MenuGuid { get; }
		public string MenuText { get; }
		public ToolBase MenuTool { get; }
		public List<KeyValuePair<ToolBase, MenuEntry>> ToolList { get; } = new List<KeyValuePair<ToolBase, MenuEntry>>();
	}
}
