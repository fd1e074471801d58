/*
 * Builds the solid for an open half-round gutter. A 12-sided cylinder of the given diameter, as
 * long as lenX plus both extensions, has one side cut away by a box. When the wall is thin enough,
 * a smaller inner cylinder is also subtracted to hollow it. The result is transformed by a matrix
 * derived from globMatrix and stored with that matrix in mSolid. CreateSolid reads the parameters
 * by the index order in which the constructor adds them.
 */
namespace Brivelin.CyNcStruct.Solids
{
  using System;
  using System.Runtime.Serialization;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Geo3D;
  using Brivelin.CyMath.Collections;
  using Brivelin.CySolid;


  [Serializable]
  public class SolidArcGutter : NcBaseSolid
	{
    #region Constructor

    internal SolidArcGutter(NcBaseNode parent) : base(parent)
    {
      return;
    }


    public SolidArcGutter(NcBaseNode parent, string name, string lenX, string diameter, 
      string thickness, string exBegin, string exEnd) : base(parent)
    {
      mName = name;

      mParameter.SetCapacity(5);
      int _iPosLenX   = mParameter.Add(new NcPara("lenX", 0.0, lenX));
      int _iPosDia    = mParameter.Add(new NcPara("diameter", 0.0 ,diameter));
      int _iPosThick  = mParameter.Add(new NcPara("thickness", 0.0, thickness));
      int _iPosExB    = mParameter.Add(new NcPara("exBegin", 0.0, exBegin));
      int _iPosExE    = mParameter.Add(new NcPara("exEnd", 0.0, exEnd));
    }

    #endregion Constructor

    #region Serialization

    protected SolidArcGutter(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      return;
    }

    #endregion Serialization

    #region General

    public override NcBaseObj Clone(object parentObj)
    {
      SolidArcGutter _newObj = new SolidArcGutter(parentObj as NcBaseNode);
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
        double _exBegin= this.Parameter[3].mVal.dVal;
        double _exEnd  = this.Parameter[4].mVal.dVal;
        
        double _lenX   = this.Parameter[0].mVal.dVal;
        // Example: lenX 1000, exBegin 50 and exEnd 20 give a body 1070 long, and the shift below
        // is -550, so the unextended 1000 stays centred on the origin.
        double _lenXex = _lenX + _exBegin + _exEnd;
        
        double _dia    = this.Parameter[1].mVal.dVal;
        double _thick  = this.Parameter[2].mVal.dVal;

        // A thickness below 0.002, including zero or a negative value, is raised to 0.002.
        _thick = Util.Max(_thick, 2.0E-3);

        Matrix34 _globMatrix = Matrix34.RotationY(0.0, -1.0) * Matrix34.Translation	(-0.5 * _lenX - _exBegin, 0.0, 0.0) * globMatrix;

        // create solid
        int _count = 12;
        Solid sol = new Solid();
        sol.Cylinder(0.5*_dia, _lenXex, _count, this.mMatID, this.mMatID, this.mMatID);
        // correnction of boolean difference
        sol.Rotate(0.0, 0.0, Math.PI / _count);
        
        
        // diff
        Solid sol1 = new Solid();
        sol1.Box(new Vector3(2 * _dia, 2 * _dia, 2 * _lenXex), this.mMatID, this.mMatID, this.mMatID); 
        // With Box anchored at its corner, this box covers x from -2·dia to 0 and runs past both
        // cylinder ends in z, so the difference removes the negative-x half.
        sol1.Translate(-2 * _dia, -_dia, -0.25 * _lenXex);
        sol.Difference(sol1);

        // Hollowing needs thick below the radius minus 0.001; with dia 100, thick must stay under
        // 49.999, otherwise the half cylinder stays solid.
        if(_thick < _dia*0.5 - 1.0E-3)
				{
          Solid sol2 = new Solid();
          // The inner cylinder is 2·thick shorter and is shifted by thick, leaving a closed wall
          // at each end; dia 100, thick 5 and length 1070 give radius 45 over 1060.
          double _lex = _lenXex - 2*_thick;
          sol2.Cylinder(0.5*_dia - _thick, _lex, _count, this.mMatID, this.mMatID, this.mMatID); 
          // correnction of boolean difference
          sol2.Rotate(0.0, 0.0, Math.PI / _count);
          sol2.Translate(0.0, 0.0, _thick);
          sol.Difference(sol2);
				}

        // transscale it
        sol.Transform(new Matrix4(_globMatrix));
        // mSolid keeps the shifted matrix, not globMatrix itself.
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
