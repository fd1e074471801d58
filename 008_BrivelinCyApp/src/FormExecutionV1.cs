using System;
using System.Collections.Generic;
using Brivelin.CyCore.PlugIn;
using Infragistics.Win.UltraWinToolbars;

namespace Brivelin.CyApp
{
	/// <summary>
	/// The menu entries of one plug-in menu on the tools toolbar, by the tool that shows each
	/// (the click chain's menu-entry handler looks an entry up by its tool).
	/// </summary>
	internal class FormExecutionV1
	{
		private readonly Dictionary<string, MenuEntry> entries = new Dictionary<string, MenuEntry>();

		public FormExecutionV1(Guid id)
		{
			Id = id;
		}

		public Guid Id { get; }

		public MenuEntry GetEhandlerByTool(ToolBase tool)
		{
			MenuEntry entry;
			return tool != null && entries.TryGetValue(tool.Key, out entry) ? entry : null;
		}
	}
}
