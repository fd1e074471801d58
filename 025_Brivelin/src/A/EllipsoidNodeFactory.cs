/*
 * Supplies a localized display name and creates EllipsoidNode instances that keep this factory as
 * their creator, starting with the default sizes and edge count.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Geometry;


namespace A
{
  // ellipsoid segment
  internal class EllipsoidNodeFactory :
    SceneNodeFactory
  {
    public EllipsoidNodeFactory()
    {
    }


    public override string Name
    {
      get
      {
        return LN.L(241409);
      }
    }

    public override ISceneNode CreateNode()
    {
      return (ISceneNode)(new EllipsoidNode( this ));
    }

  }
}
