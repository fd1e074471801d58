/*
 * Event data for completing a context menu: a menu kind fixed at construction, and a
 * CustomTaskList that each instance creates empty.
 */
namespace Brivelin.CyCore
{
	public class CompleteContextMenuEventArgs : System.EventArgs
	{
		public enum ContextMenuType
		{
			init,
			createItem,
			ViewCubeContextMenu
		}

		private Brivelin.CyCore.CompleteContextMenuEventArgs.ContextMenuType type;

		private Brivelin.CyCore.Collections.CustomTaskList customTaskList;

		public CompleteContextMenuEventArgs(Brivelin.CyCore.CompleteContextMenuEventArgs.ContextMenuType type)
		{
			this.type = type;
			// The property has only a getter, so every reader gets this same list instance and
			// none can replace it.
			this.customTaskList = new Brivelin.CyCore.Collections.CustomTaskList();
		}

		public Brivelin.CyCore.Collections.CustomTaskList CustomTaskList
		{
			get
			{
				return this.customTaskList;
			}
		}

		public Brivelin.CyCore.CompleteContextMenuEventArgs.ContextMenuType Type
		{
			get
			{
				return this.type;
			}
		}
	}
}
