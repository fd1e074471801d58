/*
 * Carries one toolbar event to MDIParentToolEventHandler: the constructor stores the tool, mouse
 * button and event kind. resultObject is not set by the constructor, so a handler can fill it.
 */
namespace Brivelin.DalraVel
{
    using System.Windows.Forms;

    public class MDIParentToolEventHandlerArgs
    {
        #region Constructors and Destructors

        public MDIParentToolEventHandlerArgs(object tool, MouseButtons b, eMDIParentToolEventHandlerTyp t)
        {
            this.eventTool = tool;
            this.button = b;
            this.typ = t;
        }

        #endregion

        #region Fields

        public MouseButtons button;

        public object eventTool;

        public object resultObject;

        public eMDIParentToolEventHandlerTyp typ;

        #endregion
    }
}
