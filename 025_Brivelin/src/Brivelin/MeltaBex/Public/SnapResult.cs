/*
 * Mutable struct that holds a snap outcome. In default(SnapResult), hit is false, SnappedOn is
 * SnapOnNothing and NodeHit is null.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex.Collections;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.MeltaBex.Public
{
  public struct SnapResult
  {
    public bool hit;
    public SnapFlags SnappedOn;
    public ISceneNode NodeHit;
    public int FaceHit;
    public Plane PlaneHit;
    public Line3 LineHit;
    public Vector3 PointHit;
	};
}
