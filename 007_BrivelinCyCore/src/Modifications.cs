using System;

namespace Brivelin.CyCore
{

   /// <summary>
   /// Enumeration of ModificationFlags
   /// </summary>

   [Flags]
   public enum Modifications
   {
      /// <summary>
      /// Flags: combine with | and test single bits; each value is a distinct power of two.
      /// </summary>
      Delete             = 1,
      Copy               = 2,

      MoveX              = 4,
      MoveY              = 8,
      /// <summary>
      /// MoveX, MoveY and MoveZ are separate bits so an object can be movable along some axes only.
      /// </summary>
      MoveZ = 16,

      RotateX            = 32,
      RotateY            = 64,
      RotateZ            = 128,

      MirrorByAxis       = 256,
      MirrorByPlane      = 512,
      Transform          = 1024,

      ChangeDrawingPriority = 2048,

      AssignProperties = 4096,

   // consistent to plane modification
      RotateInViewPlane  = 8192,
      /// <summary>
      /// Names as written; these bits sit above RotateInViewPlane.
      /// </summary>
      MirrowX            = 16384,
      MirrowY            = 32768,
      CHOOSING           = 65536,
      Snapping           = 131072,

      // Named by the main program's modification buttons of another version (008 MDIParent.3.cs);
      // no object of this version allows them.
      None               = 0,
      Combine            = 262144,
      ArteryHeartCouplingOut = 524288,
      Geometry           = 1048576,
      SelectionSimple    = 2097152,
      SelectionGroup     = 4194304,
      Combined           = 8388608,
      MarkerA            = 16777216,
      MarkerV            = 33554432,
      All                = 67108864,
      ID                 = 134217728,
      RelAll             = 268435456,

   }
 
}
