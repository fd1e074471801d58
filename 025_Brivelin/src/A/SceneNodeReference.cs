/*
 * Forwards most node properties to a target node: bounds, drawability, display list, material,
 * default Z and snap points are all read from or written to the target, and each of them throws
 * while no target is set. The ReferencedNode setter is the only place where the target changes. It
 * turns a reference to a reference into a direct link, and it disposes a replaced target once no
 * other reference in SceneManager still uses it. Child operations are refused.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Geometry;


namespace A
{
  // scene node reference
  internal class SceneNodeReference :
    SceneNode,
    ISceneNodeReference
  {
    /// <summary>
    /// Once this is set through ReferencedNode it holds the target's own target instead of another
    /// reference node.
    /// </summary>
    private ISceneNode referencedNode = null;


    public SceneNodeReference( ISceneNodeFactory factory ) :
      base(factory)
    {
    }


    #region ISceneNodeReference Members

    public virtual ISceneNode ReferencedNode
    {
      get { return referencedNode; }

      set
      {
        // Assigning the current target, or a reference that already points at it, returns early,
        // so nothing is disposed and the bounds are not invalidated.
        if( referencedNode == value || ( value is ISceneNodeReference &&
            referencedNode == ((ISceneNodeReference)value).ReferencedNode ) )
          return;

        if( referencedNode != null )
        {
          ISceneNode prev = referencedNode;
          // The field is cleared before the scan so that this node does not count itself as a
          // remaining user of prev.
          referencedNode = null;
          // Replacing or clearing the target disposes the old one through SceneManager, unless
          // another reference still points to it.
          foreach( ISceneNode node in SceneManager.GetSceneNodes( false ) )
            if( node is ISceneNodeReference && ((ISceneNodeReference)node).ReferencedNode == prev )
              prev = null;
          SceneManager.DisposeSceneNode( prev );
        }
        referencedNode = value;
        // Only one level is resolved here, which is enough when the given reference had its own
        // target set through this setter.
        if( referencedNode != null )
          if( referencedNode is ISceneNodeReference )
            referencedNode = ((ISceneNodeReference)referencedNode).ReferencedNode;
        // Bounds come from the target, so they are invalidated after every change of target.
        InvalidateBounds( true );
      }
    }

    #endregion

    #region ISceneNode Members

    /// <summary>
    /// A reference has no children of its own, so it counts none; all other child operations throw
    /// instead of forwarding to the target.
    /// </summary>
    public override int ChildCount
    {
      get
      {
        return 0;
      }
    }

    public override IBounds LocalBounds
    {
      get
      {
        // Each forwarded member checks for a missing target first and throws
        // BaseNullReferenceException instead of returning a default value.
        if( referencedNode == null )
          throw new BaseNullReferenceException( LN.L(241784) );
        return referencedNode.LocalBounds;
      }
    }

    public override bool Drawable
    {
      get
      {
        if( referencedNode == null )
          throw new BaseNullReferenceException( LN.L(241784) );
        return referencedNode.Drawable;
      }
    }

    public override IDisplayList DisplayList
    {
      get
      {
        if( referencedNode == null )
          throw new BaseNullReferenceException( LN.L(241784) );
        return referencedNode.DisplayList;
      }
    }

    public override IMaterial Material
    {
      get
      {
        if( referencedNode == null )
          throw new BaseNullReferenceException( LN.L(241784) );
        return referencedNode.Material;
      }

      // The setter writes to the target itself, so every reference to the same target sees the new
      // material; DefaultZ behaves the same way.
      set
      {
        if( referencedNode == null )
          throw new BaseNullReferenceException( LN.L(241784) );
        referencedNode.Material = value;
      }
    }

    public override double DefaultZ
    {
      get
      {
        if( referencedNode == null )
          throw new BaseNullReferenceException( LN.L(241784) );
        return referencedNode.DefaultZ;
      }

      set
      {
        if( referencedNode == null )
          throw new BaseNullReferenceException( LN.L(241784) );
        referencedNode.DefaultZ = value;
      }
    }

    public override bool HasSnapPoints
    {
      get
      {
        if( referencedNode == null )
          throw new BaseNullReferenceException( LN.L(241784) );
        return referencedNode.HasSnapPoints;
      }
    }

    // Returns aligned object snap points coordinates for an editor
    public override IVector3List SnapPoints
    {
      get
      {
        if( referencedNode == null )
          throw new BaseNullReferenceException( LN.L(241784) );
        return referencedNode.SnapPoints;
      }
    }

    public override void CopyFrom( ISceneNode sourceNode ,
      bool cloneMaterials , bool cloneTextures )
    {
      if( !(sourceNode is ISceneNodeReference) )
        throw new BaseInvalidOperationException( LN.L(241289) );
      // Assigning through the property rather than the field applies the flattening and disposal
      // rules. Afterwards this node and the source share one target.
      base.CopyFrom( sourceNode , cloneMaterials , cloneTextures );
      ReferencedNode = ((ISceneNodeReference)sourceNode).ReferencedNode;
    }

    public override ISceneNode GetChild( int index )
    {
      throw new BaseNotSupportedException( LN.L(241719) );
    }
    
    public override int AddChild( ISceneNode node )
    {
      throw new BaseNotSupportedException( LN.L(241719) );
    }

    public override void RemoveChild( ISceneNode node )
    {
      throw new BaseNotSupportedException( LN.L(241719) );
    }

    public override void RemoveChildren()
    {
      throw new BaseNotSupportedException( LN.L(241719) );
    }

    public override int FindChild( ISceneNode node )
    {
      throw new BaseNotSupportedException( LN.L(241719) );
    }

    #endregion
  }
}
