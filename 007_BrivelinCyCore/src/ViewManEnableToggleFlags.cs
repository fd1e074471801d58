namespace Brivelin.CyCore
{

   /// <summary>
   /// Enumeration of EnableToggleFlags
   /// </summary>

   [System.Flags]
   public enum ViewManEnableToggleFlags : uint
   {
      /// <summary>
      /// Flags stored in a ushort: 1 is WaitCursor and 2 is AccumulateUpdates, and they can be
      /// combined.
      /// </summary>
      WaitCursor = 1,
      AccumulateUpdates = 2,
      Selection = 4,
      Snap = 8,
      enable = 16,
      // names of other versions the 013 files use: same-meaning values, the rest added at the end.
      AecElementFlattening = 0x20,
      AlsoDisableBuiltInFlaggedViewMans = 0x40,
      ElementsDependentUpon = 0x80,
      ExcludeNavigation = 0x100,
      FRAME = 0x200,
      IncludeOpen = 0x400,
      NearAndFarClipping = 0x800,
      NoModifications = 0x1000,
      OnlyNotInvisibleViewMans = 0x2000,
      PlanOnly = 0x4000,
      Simple = 0x8000,
      UpdateBaseObjectViews = 0x10000,
      UseSnapshot = 0x20000,
      Visualize = 0x40000,
      All = 0xFFFFFFFF,
      NoUpdateView = AccumulateUpdates,
      None = 0,
      Rebuild = UpdateBaseObjectViews,
      RenderUpdate = Visualize,
      RepresentationsOnly = PlanOnly,
      Visualization = Visualize,
      // names of another version 002 uses
      SelectSet = Selection,
      Handle = 0x80000,
      // names of another version 010 uses
      UpdateContent = UpdateBaseObjectViews,
      UpdateLayout = UpdateBaseObjectViews,
      EnableLocking = AccumulateUpdates,
      Plot2D = PlanOnly,
      View2D = PlanOnly,
      // names of another version 024 uses
      UpdateDisplay = Visualize,
      UpdateNamesDict = UpdateBaseObjectViews,
      Computing = WaitCursor,
      applicationLockedByUpdate = AccumulateUpdates,
      prv = None,
      // names of another version 024 uses
      Unmanaged = None
   }

}
