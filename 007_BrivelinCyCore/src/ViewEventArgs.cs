/*
 * Event data that carries only the IView the event refers to, set once at construction.
 */
namespace Brivelin.CyCore
{
    public class ViewEventArgs : System.EventArgs
    {
        private IView view;

        public ViewEventArgs(IView view)
        {
            this.view = view;
        }

        public IView View
        {
            get { return view; }
        }
    }
}
