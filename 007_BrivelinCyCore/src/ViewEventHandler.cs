/*
 * View event callback that takes only the ViewEventArgs, with no sender parameter.
 */
namespace Brivelin.CyCore
{
   public delegate void ViewEventHandler(ViewEventArgs e);
}
