/*
 * Transform callback returning bool; a multicast invoke yields only the last handler's result.
 */
namespace Brivelin.CyCore
{
   public delegate bool TransformEventHandler(object sender, TransformEventArgs e);

}
