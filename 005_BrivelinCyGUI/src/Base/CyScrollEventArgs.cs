/*
 * Bundles one scroll notification: the scroll event kind, the new position and a Win32 SCROLLINFO
 * record. All three are fixed at construction and exposed read-only, and the class does not derive
 * from EventArgs.
 */
namespace Brivelin.CyGUI.Base {
    using System;
    using System.Windows.Forms;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Win32;

    /// <summary>
    /// Event args for the reflected dotnet GetScrollInfo calls from the CySplitters
    /// </summary>
    public class CyScrollEventArgs {
        private ScrollEventType scrollEventType;
        private int newValue;
        private User32Api.SCROLLINFO scrollInfo;

        public CyScrollEventArgs(ScrollEventType type, int newValue, User32Api.SCROLLINFO info) {
            this.scrollEventType = type;
            this.newValue = newValue;
            this.scrollInfo = info;
        }

        public User32Api.SCROLLINFO ScrollInfo {
            get {
                return scrollInfo;
            }
        }

        public ScrollEventType Type {
            get {
                return scrollEventType;
            }
        }
        /// <summary>
        /// Holds the position passed to the constructor; nothing here checks it against the range
        /// in ScrollInfo.
        /// </summary>
        public int NewValue {
            get {
                return newValue;
            }
        }
    }
}
