/*
 * Standard (sender, SelectObjectEventArgs) callback signature for object-selection events.
 */
namespace Brivelin.CyCore
{
   public delegate void SelectObjectEventHandler(object sender, SelectObjectEventArgs e);

}
