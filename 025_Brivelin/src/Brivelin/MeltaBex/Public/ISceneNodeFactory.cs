/*
 * Named factory whose CreateNode returns an ISceneNode. ISceneNode.Factory exposes an instance of
 * it.
 */
using System;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Collections;

namespace Brivelin.MeltaBex.Public
{
  public interface ISceneNodeFactory
  {
    String Name { get; }
    ISceneNode CreateNode();
  }
}
