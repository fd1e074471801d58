/*
 * Holds a task's label, click handler and keyboard shortcut as read-only values fixed at
 * construction, with a button descriptor exposed alongside them.
 */
using System.Windows.Forms;
using Brivelin.CyGUI;

namespace Brivelin.CyCore {
    public class CustomTask {
        private string m_text;
        private System.EventHandler m_onClick;
        private Shortcut m_shortcut;
        private ButtonDescriptor m_button;

        /// <summary>
        /// The arguments are stored as given, without checks, so text or onClick may be null.
        /// </summary>
        public CustomTask(string text, System.EventHandler onClick, Shortcut shortcut) {
            this.m_text = text;
            this.m_onClick = onClick;
            this.m_shortcut = shortcut;
            this.m_button = null;
        }

        public string Text {
            get { return this.m_text; }
        }

        public System.EventHandler OnClick {
            get { return this.m_onClick; }
        }

        public Shortcut Shortcut {
            get { return this.m_shortcut; }
        }

        public ButtonDescriptor ButtonDescription {
            get { return this.m_button; }
        }
    }
}
