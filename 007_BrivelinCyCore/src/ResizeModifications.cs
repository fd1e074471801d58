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

   }
 
}
