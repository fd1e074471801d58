using System;

namespace Brivelin.CyCore
{

   /// <summary>
   /// Enumeration of ResizeModificationsFlags
   /// </summary>

   [Flags]
   public enum ResizeModifications
   {
      /// <summary>
      /// Flags: AddPoints and RemovePoints can be combined with Resize.
      /// </summary>
      Resize             = 1,
      AddPoints          = 2,
      RemovePoints       = 4,
      // names of other versions the 013 files use: same-meaning values, the rest added at the end.
      Exchange = 0x8,
      ChangeBegin = 0x10,
      ChangeEnd = 0x20,
      // names of another version 006 uses
      CanMirrorHorizontal = 0x40,
      CanMirrorVertical = 0x80,
      // names of another version 024 uses
      resize = Resize,
      Move = 0x100,
      // names of another version 024 uses
      PointsOnly = AddPoints|RemovePoints
   }
 
}
