/*
 * Event data that carries an optional selected page node and a free-form Tag object; both start
 * null unless given and can be changed after construction.
 */
using System;

namespace Brivelin.CyGUI.Base
{
	public class CyDialogUpdateEventArgs : EventArgs
	{
		CyPageNode thisSelectedPageNode;
		object tag;

		public CyDialogUpdateEventArgs() {
			thisSelectedPageNode = null;
			tag = null;
		}

		public CyDialogUpdateEventArgs(CyPageNode selectedPageNode) {
			thisSelectedPageNode = selectedPageNode;
			tag = null;
		}

		public CyPageNode SelectedPageNode {
			get { return thisSelectedPageNode; }
			set { thisSelectedPageNode = value; }
		} // SelectedPageNode

		public object Tag {
			get { return tag; }
			set { tag = value; }
		} // Tag
	}
}
