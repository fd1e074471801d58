using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Geometry;


namespace A
{
  // default scene node factory
  internal class SceneNodeFactory :
    ISceneNodeFactory
  {
    public SceneNodeFactory()
    {
    }


    public virtual string Name
    {
      get
      {
        return LN.L(241700);
      }
    }


    /// <summary>
    /// Returns a new SceneNode bound to this factory, so the node can report which factory made it.
    /// </summary>
    public virtual ISceneNode CreateNode()
    {
      return new SceneNode( this );
    }
  }
}
