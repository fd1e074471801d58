/*
 * Wraps one object payload for tool events; ToolNestable's lifecycle events send null.
 */
using Brivelin.CyCore;

namespace Brivelin.AECPlus.Tools
{
	public class ToolEventSenderArgs
	{
		public ToolEventSenderArgs(object data)
		{
			this.data = data;
		}

		public object data;
	}
}
