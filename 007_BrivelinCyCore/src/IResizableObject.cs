using Brivelin.CyMath;

namespace Brivelin.CyCore
{

   /// <summary>
   /// Objects that can be resized, with optional adding and removing of points.
   /// </summary>
   public interface IResizableObject
   {
   #region ---------- methods ----------
    /// <summary>
    /// Checks if this object is able to do a given modification
    /// </summary>
    /// <param name="modification">The modification that has to be proven</param>
    /// <returns>True if the object is able to do this modification; otherwise false</returns>
    bool CanDoModification(ResizeModifications modification);

   #endregion ----- methods -----
   #region ---------- properties ----------
    /// <summary>
    /// Provides the main 3D geometric content of an object that is
    /// able to be resized
    /// </summary>
    IGeo3D  ResizeData    {get;}

    /// <summary>
    /// Provides the consistent plane this object gets resized in, if any.
    /// Note that this is not required for resize operations but for stretch operations.
    /// Returns null if not applicable.
    /// </summary>
    Plane ResizePlane { get; }

   #endregion ----- properties -----
  }

}
