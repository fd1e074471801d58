/*
 * Base of the path elements: each extends a shared point list with its geometry through AddPoints
 * or its bounds through AddBounds, returns false when the list does not suit it, and can be scaled
 * and cloned.
 */
using System;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyMath.Geo2D {
  [Serializable]
  public abstract class PathElement: ICloneable {
    public abstract object Clone();
    public abstract bool AddPoints(Vector2List points);
    public abstract bool AddBounds(Poly2 pathContour, Vector2List points);
    public abstract void Scale(double sx, double sy);

    public PathElement() {
    }

    public PathElement(PathElement source) {
    }
  } // class PathElement
} // namespace Brivelin.CyMath.Geo2D
