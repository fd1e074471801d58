namespace Brivelin.CyCore
{
   /// <summary>
   /// Public enumeration of possible cursor drawing states that may occur.
   /// Used in the 2D and 3D view's OnPaint event methods and the Snap method,
   /// but not in older 2D display objects that still use a private state enum.
   /// </summary>

   public enum ViewUpdateReason
   {
      /// <summary>
      /// Reason passed to UpdateView; drives whether the cursor is cleared, drawn or replaced.
      /// </summary>
      ClearCursor,
      DrawCursor,
      ReplaceCursor,
      DrawOldCursor,
      /// <summary>
      /// Last member: requests a full repaint rather than a cursor-only update.
      /// </summary>
      InvalidateView,
      // names of another version the 013 files use
      Background,
      CursorObject,
      Wireframe,
      // names of another version 006 uses
      WorkPlaneChange = InvalidateView,
      UpdateCursor = ReplaceCursor,
      // names of another version 010 uses
      Other = InvalidateView,
      Repaint = InvalidateView,
      // names of another version 024 uses
      Cursor = CursorObject,
      CursorMoved = ReplaceCursor,
      modifyCursor = ReplaceCursor,
      RemoveCursor = ClearCursor,
      Insert = InvalidateView,
      boundaryChanging = InvalidateView,
      // names of another version 024 uses
      Decoration,
      TimedPaint
   }

}
