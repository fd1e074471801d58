using System;

namespace Brivelin.CyCore
{

   /// <summary>
   /// Enumeration of ReshapeModifications
   /// </summary>

   [Flags]
   public enum ReshapeModifications
   {
	  /// <summary>
	  /// has the same meaning as PointTranslation since this
	  /// is the only gemetric enclosure this object allows.
	  /// Points structure remains untouched!
	  /// </summary>
      Resize             = 1,

	  /// <summary>
	  /// Moves points inside 3D boundaries (if any)
	  /// </summary>
      PointTranslation   = 1,

	  /// <summary>
	  /// Inserts points along existing ones to allow geometric
	  /// extension without re-defining everything.
	  /// </summary>
      PointInsertion     = 4,

	  /// <summary>
	  /// Deletes points to allow geometric extension without 
	  /// re-defining everything.
	  /// </summary>
      PointDeletion      = 8,
   }

}
