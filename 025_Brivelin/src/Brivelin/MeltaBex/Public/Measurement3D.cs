/*
 * Holds one measurement between two points, each given as a scene node and a position, plus a
 * label, a factor and a selection flag; Clone and CopyValuesTo both go through CopyValuesFrom.
 */
#region Using Directives
using System;

using Brivelin.PrilaZo;
#endregion

namespace Brivelin.MeltaBex.Public
{
  /// <summary>
  /// Contains all infos needed for the 3D measurement tool.
  /// </summary>
  public class Measurement3D : ICloneable
  {

    #region Fields
    public ISceneNode Node1 = null;
    public ISceneNode Node2 = null;
    public Brivelin.CyMath.Vector3 Position1 = new Brivelin.CyMath.Vector3();
    public Brivelin.CyMath.Vector3 Position2 = new Brivelin.CyMath.Vector3();
    public string Label = "";
    public double Factor = 1;
    public bool Selected = false;
    #endregion Fields

    #region Constructors
    public Measurement3D()
    {
    }
    #endregion Constructors

    #region Public methods
    public object Clone()
    {
      Measurement3D m = new Measurement3D();
      m.CopyValuesFrom(this);
      return m;
    }
    public void CopyValuesFrom(Measurement3D other)
    {
      if (other == null) throw new BaseArgumentNullException();
      // Nodes are assigned by reference, while the positions below go through
      // Vector3.CopyValuesFrom into this instance's existing vectors instead of replacing them.
      Node1 = other.Node1;
      Node2 = other.Node2;
      Label = other.Label;
      Factor = other.Factor;
      Selected = other.Selected;
      Position1.CopyValuesFrom(other.Position1);
      Position2.CopyValuesFrom(other.Position2);
    }

    public void CopyValuesTo(Measurement3D other)
    {
      // Null is rejected here before delegating, so the error comes from this call rather than
      // from calling a method on null.
      if (other == null) throw new BaseArgumentNullException();
      other.CopyValuesFrom(this);
    }

    #endregion Public methods
  }
}
