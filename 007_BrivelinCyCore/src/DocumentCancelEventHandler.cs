/*
 * Document cancel-event callback that takes only the DocumentCancelEventArgs, with no sender
 * parameter.
 */
namespace Brivelin.CyCore
{
   public delegate void DocumentCancelEventHandler(DocumentCancelEventArgs e);

}
