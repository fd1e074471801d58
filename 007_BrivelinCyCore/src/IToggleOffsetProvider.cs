using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyCore
{
   /// <summary>
   /// Objects that add offset points used when toggling positions during a modification.
   /// </summary>
   public interface IToggleOffsetProvider
   {
      #region ---------- methods ----------
      /* returns true if this is generally able to provide toggle offsets */
      bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification);

      /* transforms its content by a given translation */
      void TransformToggleOffset(Vector3 toggleOffset);
      #endregion ----- methods -----
   }
}
