using System;
using Brivelin.CyMath;

namespace Brivelin.CyCore
{
   /// <summary>
   /// Meeth returns the map of a view.
   /// </summary>
   public delegate IViewMap  ViewMapHookDelegate();
   
   /// <summary>
   /// Interface for the basic views.
   /// </summary>
   public interface IView
   {
   #region ---------- properties ----------

    /// <summary>
    /// Fixed identity of the view; RecreateView reuses it so saved references still resolve.
    /// </summary>
    System.Guid    ViewGuid  { get; }
    /// <summary>
    /// Marks graphics views as distinct from ordinary views.
    /// </summary>
    bool           IsGraphicView { get; }
    Document       Document  { get; }
    BFoil          ActiveFoil { get; }
    IViewMap       ViewMap   { get; }
    string         ViewName  { get; set; }
    Brivelin.CyGUI.Base.ICyPersistFormProps FormProps  { get; }
    System.Windows.Forms.Timer FormTimer { get; }
    /// <summary>
    /// Set-only; the view calls the delegate to obtain its map.
    /// </summary>
    ViewMapHookDelegate ViewMapHook { set; }
   #endregion ----- properties -----

  }

}
