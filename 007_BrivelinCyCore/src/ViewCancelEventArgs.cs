/*
 * Event data that carries the affected IView; handlers can set Cancel on it to stop the action.
 */
namespace Brivelin.CyCore
{
    public class ViewCancelEventArgs : System.ComponentModel.CancelEventArgs
    {
        private IView view;

        public ViewCancelEventArgs(IView view)
        {
            this.view = view;
        }

        public IView View
        {
            get { return view; }
        }
    }
}
