namespace Brivelin.CyCore
{

   /// <summary>
   /// Enumeration of EnableToggleFlags
   /// </summary>

   [System.Flags]
   public enum ViewManEnableToggleFlags : ushort
   {
      /// <summary>
      /// Flags stored in a ushort: 1 is WaitCursor and 2 is AccumulateUpdates, and they can be
      /// combined.
      /// </summary>
      WaitCursor = 1,
      AccumulateUpdates = 2,
      Selection = 4,
      Snap = 8,
      enable = 16
   }

}
