/*
 * Carries a tool to event handlers, which can answer by setting Cursor; until one does, Cursor
 * stays null.
 */
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;

namespace Brivelin.CyCore {
	public class CursorRequestEventArgs : System.EventArgs {
		private Tool m_tool;
		private Cursor m_cursor;

		public CursorRequestEventArgs(Tool tool) {
			this.m_tool = tool;
			this.m_cursor = null;
		}

		public Tool Tool {
			get {
				return this.m_tool;
			}
		}

		public Cursor Cursor {
			get {
				return this.m_cursor;
			}
			set {
				this.m_cursor = value;
			}
		}
	}
}
