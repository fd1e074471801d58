/*
 * Foil event callback that takes only the FoilEventArgs, with no sender parameter.
 */
namespace Brivelin.CyCore
{
   public delegate void FoilEventHandler(FoilEventArgs e);

}
