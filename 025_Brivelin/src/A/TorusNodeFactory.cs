/*
 * Supplies a localized display name and creates TorusNode instances that keep this factory,
 * starting with the torus's default radii and edge counts.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Geometry;


namespace A
{
  // torus
  internal class TorusNodeFactory :
    SceneNodeFactory
  {
    public TorusNodeFactory()
    {
    }


    public override string Name
    {
      get
      {
        return LN.L(241430);
      }
    }

    public override ISceneNode CreateNode()
    {
      return (ISceneNode)(new TorusNode( this ));
    }

  }
}
