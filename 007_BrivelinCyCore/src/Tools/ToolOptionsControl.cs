/*
 * Base panel for a tool's options, holding the owning tool and whether the panel is optional.
 * ToolOptionsWindow reads both when it closes: for a mandatory panel it finishes the tool, and for
 * an optional one it only detaches the panel.
 */
using System.Windows.Forms;
using Brivelin.CyCore.Cursors;

namespace Brivelin.CyCore.Tools
{
    public class ToolOptionsControl : UserControl
    {
        public ToolOptionsControl()
            : this( /* parentTool = */ null,
                    /* optionalControl = */ false )
        {
        }

        public ToolOptionsControl(Tool parentTool)
            : this(parentTool,
                    /* optionalControl = */ false )
        {
        }

        /// <summary>
        /// Both shorter constructors chain here. Their defaults are a null tool, which the window
        /// skips when closing, and a mandatory panel.
        /// </summary>
        public ToolOptionsControl(Tool parentTool, bool optionalControl)
        {
            m_tool = parentTool;
            m_optionalControl = optionalControl;
        }

        public Tool ParentTool
        {
            get {
                return this.m_tool;
            }
        }

        public bool OptionalControl
        {
            get {
                return this.m_optionalControl;
            }
        }

        /// <summary>
        /// Called by ToolOptionsWindow only before a close it forces with Enter. It does nothing
        /// unless a subclass overrides it.
        /// </summary>
        public virtual void OnBeforeCloseControl(object sender)
        {
        }

        private readonly Tool m_tool;
        private readonly bool m_optionalControl;
    }
}
