/*
 * Supplies a localized name and creates SceneNodeReference instances without a target; the target
 * must be assigned through ReferencedNode before any forwarded member is used.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Geometry;


namespace A
{
  // scene node reference
  internal class SceneNodeReferenceFactory :
    ISceneNodeFactory
  {
    public SceneNodeReferenceFactory()
    {
    }


    public virtual string Name
    {
      get
      {
        return LN.L(239811);
      }
    }


    public virtual ISceneNode CreateNode()
    {
      return (ISceneNode)(new SceneNodeReference( this ));
    }
  }
}
