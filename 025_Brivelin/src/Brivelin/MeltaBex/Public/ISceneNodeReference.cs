/*
 * Scene node that implements all of ISceneNode and also holds another node through the settable
 * ReferencedNode.
 */
using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

namespace Brivelin.MeltaBex.Public
{
  public interface ISceneNodeReference : ISceneNode, ICloneable
  {
    ISceneNode ReferencedNode
    {
      get;
      set;
    }
  }
}
