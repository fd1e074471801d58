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

   }
 
}
