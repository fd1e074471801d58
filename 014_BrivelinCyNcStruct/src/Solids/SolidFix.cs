/*
 * Holds a ready-made solid and, in CreateSolid, places a copy of it in world coordinates with the
 * given global matrix, keeping the result as this object's SolidObj. The held solid travels
 * through serialization under the key "solFix", and Clone gives the clone its own copy.
 */
namespace Brivelin.CyNcStruct.Solids
{
  using System;
  using System.Runtime.Serialization;
  using Brivelin.CyMath;
  using Brivelin.CySolid;


  /// <summary>
  /// A solid given as it is (free form, e.g. for cutting); it has no parameters and is only
  /// placed by the global matrix.
  /// </summary>
  [Serializable]
  public class SolidFix : NcBaseSolid
	{
    #region Field

    /// <summary>
    /// The solid in its local system. It stays null after the internal constructor until Clone or
    /// deserialization fills it, and CreateSolid returns false while it is null.
    /// </summary>
    private Solid mFixSolid;

    #endregion Field

    #region Constructor

    /// <summary>
    /// Used by Clone, which sets the fields afterwards.
    /// </summary>
    internal SolidFix(NcBaseNode parent) : base(parent)
    {
      return;
    }


    public SolidFix(NcBaseNode parent, string name, Solid solid) : base(parent)
    {
      mName = name;
      mFixSolid = solid;
    }

    #endregion Constructor

    #region Serialization

    protected SolidFix(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      // The key must match the one written in GetObjectData.
      mFixSolid = (Solid)info.GetValue("solFix", typeof(Solid));
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context) 
    {
      base.GetObjectData(info, context);

      info.AddValue("solFix", this.mFixSolid);
    }

    #endregion Serialization

    #region General

    public override NcBaseObj Clone(object parentObj)
    {
      SolidFix _newObj = new SolidFix(parentObj as NcBaseNode);
      _newObj.Copy(this);
      // A null solid stays null in the clone.
      if(this.mFixSolid != null) _newObj.mFixSolid = new Solid(this.mFixSolid);
      return _newObj;
    }
    #endregion General

    #region Solid
    public override bool CreateSolid(Matrix34 globMatrix)
    {
      try
      {
        if(mFixSolid == null) return false;

        // a copy, so the given solid stays untouched
        Solid sol = new Solid(mFixSolid);
        // Only the copy is moved into world coordinates.
        sol.Transform(new Matrix4(globMatrix));
        this.mSolid = new SolidObj(globMatrix, this, sol, null);
        return true;
      }
      catch
      {
        // Any exception, for example from the transform, is reported only as false.
        return false;
      }
    }
    #endregion Solid
  }
}
