namespace Brivelin.CyNcStruct.Solids
{
  using System;
  using System.Runtime.Serialization;
  using Brivelin.CyMath;
  using Brivelin.CySolid;


  /// <summary>
  /// Round bar along X, centred on the local origin. Parameter order: lenX, diameter, exBegin,
  /// exEnd; the length grows by exBegin before and exEnd after.
  /// </summary>
  [Serializable]
  public class SolidCylinder : NcBaseSolid
	{
    #region Constructor

    internal SolidCylinder(NcBaseNode parent) : base(parent)
    {
      return;
    }


    public SolidCylinder(NcBaseNode parent, string name, string lenX, string diameter, 
      string exBegin, string exEnd) : base(parent)
    {
      mName = name;

      mParameter.SetCapacity(4);
      // length
      int _iPosLenX   = mParameter.Add(new NcPara("lenX", 0.0, lenX));
      // diameter
      int _iPosDia    = mParameter.Add(new NcPara("diameter", 0.0 ,diameter));
      // exBegin
      int _iPosExB    = mParameter.Add(new NcPara("exBegin", 0.0, exBegin));
      // exEnd
      int _iPosExE    = mParameter.Add(new NcPara("exEnd", 0.0, exEnd));
    }

    #endregion Constructor

    #region Serialization

    protected SolidCylinder(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      return;
    }

    #endregion Serialization

    #region General

    public override NcBaseObj Clone(object parentObj)
    {
      SolidCylinder _newObj = new SolidCylinder(parentObj as NcBaseNode);
      _newObj.Copy(this);
      return _newObj;
    }
    #endregion General

    #region Solid
    public override bool CreateSolid(Matrix34 globMatrix)
    {
      try
      {
        // values
        double _exBegin= this.Parameter[2].mVal.dVal;
        double _exEnd  = this.Parameter[3].mVal.dVal;
        
        double _lenX   = this.Parameter[0].mVal.dVal;
        double _lenXex = _lenX + _exBegin + _exEnd;
        
        double _dia    = this.Parameter[1].mVal.dVal;

        // the cylinder stands on Z: turn it onto X and shift it to the start
        Matrix34 _globMatrix = Matrix34.RotationY(0.0, -1.0) * Matrix34.Translation	(-0.5 * _lenX - _exBegin, 0.0, 0.0) * globMatrix;

        // create solid
        int _count = 12;
        Solid sol = new Solid();
        sol.Cylinder(0.5*_dia, _lenXex, _count, this.mMatID, this.mMatID, this.mMatID);
        sol.Rotate(0.0, 0.0, Math.PI / _count);

        // transscale it
        sol.Transform(new Matrix4(_globMatrix));
        this.mSolid = new SolidObj(_globMatrix, this, sol, null);
        return true;
      }
      catch
      {
        return false;
      }
    }
    #endregion Solid
  }
}
