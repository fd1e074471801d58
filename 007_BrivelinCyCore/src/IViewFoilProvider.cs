
namespace Brivelin.CyCore
{
   /// <summary>
   /// Interface ID-Number: I-F8C95C5A-B2A9-4753-8144-CECA930B13CC
   /// </summary>


   /// <summary>
   /// Interface for BView, meeth which caters container functionality for 2D-3D to T-man
   /// </summary>
   public interface IViewFoilProvider
   {
      /// <summary>
      /// Returns the view foil that holds this object's 2D and 3D view content.
      /// </summary>
      BView GetViewFoil();
   }

}
