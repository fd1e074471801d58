/*
 * Callback signature for handlers that receive thickness-change event arguments.
 */
namespace Brivelin.CyAEC.Elements.Layer
{
  public delegate void ThicknessChangedFunc(ThicknessChangedEventArgs e);
}
