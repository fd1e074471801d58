using Brivelin.CyMath;

namespace Brivelin.CyCore
{

   /// <summary>
   /// Objects that can be reshaped by moving, inserting or deleting points.
   /// </summary>
   public interface IReshapeable
   {
   #region ---------- methods ----------

    /// <summary>
    /// Checks if this reshapeable is able to do a given modification
    /// </summary>
    /// <param name="modification">The modification that has to be proven</param>
    /// <returns>True if the reshapeable is able to do this modification; otherwise false</returns>
    bool IsModifiableBy(ReshapeModifications modification);

   #endregion ----- methods -----
   #region ---------- properties ----------
    /// <summary>
    /// Provides the main 3D geometric content of an object that is
    /// able to be reshaped
    /// </summary>
    IGeo3D  GeometricData    {get;}

    /// <summary>
    /// Provides the consistent plane this reshapeable lies in, if any.
    /// Note that this is not required for reshape operations but distance
    /// measurement. Returns null if not applicable.
    /// </summary>
    Plane   ReshapePlane { get; }

   #endregion ----- properties -----
  }

}
