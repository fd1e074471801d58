/*
 * Document event callback that takes only the DocumentEventArgs, with no sender parameter.
 */
namespace Brivelin.CyCore
{
   public delegate void DocumentEventHandler(DocumentEventArgs e);

}
