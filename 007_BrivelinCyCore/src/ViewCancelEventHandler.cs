/*
 * View cancel-event callback that takes only the ViewCancelEventArgs, with no sender parameter.
 */
namespace Brivelin.CyCore
{
   public delegate void ViewCancelEventHandler(ViewCancelEventArgs e);

}
