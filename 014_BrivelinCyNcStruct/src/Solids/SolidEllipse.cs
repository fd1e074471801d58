/*
 * Builds an elliptical rod or tube. A closed polygon approximating an ellipse with the two given
 * diameters is swept along +X over lenX plus both extensions. When the thickness fits, a smaller
 * ellipse swept the same way is subtracted. The solid is transformed by a new Matrix34 made from
 * globMatrix and stored with it in mSolid, with no extra centring shift because the profile
 * already starts at -_off. Parameters are read by the constructor's index order.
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
  public class SolidEllipse : NcBaseSolid
	{
    #region Constructor

    internal SolidEllipse(NcBaseNode parent) : base(parent)
    {
      return;
    }


    public SolidEllipse(NcBaseNode parent, string name, string lenX, string diameterX, 
      string diameterY, string thickness, string exBegin, string exEnd, string cntSegs) : base(parent)
    {
      mName = name;

      mParameter.SetCapacity(7);

      int _iPosLenX   = mParameter.Add(new NcPara("lenX", 0.0, lenX));
      mParameter.Add(new NcPara("diameterX", 0.0 ,diameterX));
      int _iPosHeightZ= mParameter.Add(new NcPara("diameterY", 0.0,  diameterY));
      int _iPosThick  = mParameter.Add(new NcPara("thickness", 0.0, thickness));
      mParameter.Add(new NcPara("exBegin", 0.0, exBegin));
      int _iPosExE    = mParameter.Add(new NcPara("exEnd", 0.0, exEnd));
      int _iPosCntS   = mParameter.Add(new NcPara("cntSegs", 0.0, cntSegs));
    }

    #endregion Constructor

    #region Serialization

    protected SolidEllipse(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      return;
    }

    #endregion Serialization

    #region General

    public override NcBaseObj Clone(object parentObj)
    {
      SolidEllipse _newObj = new SolidEllipse(parentObj as NcBaseNode);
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
        double _lenX   = this.Parameter[0].mVal.dVal;
        // The diameters are halved to semi-axes, and their sign is ignored.
        double _width  = Math.Abs(this.Parameter[1].mVal.dVal) / 2.0;
        double _height = Math.Abs(this.Parameter[2].mVal.dVal) / 2.0;
        double _thick  = this.Parameter[3].mVal.dVal;
        double _exBegin= this.Parameter[4].mVal.dVal;
        double _exEnd  = this.Parameter[5].mVal.dVal;
        // At least four segments are used: a cntSegs of 2.7 truncates to 2 and is raised to 4.
        int    _count  = Util.Max(4, (int)this.Parameter[6].mVal.dVal);
        
        // poly
        double _rad    = (2 * Math.PI)/_count;
        
        Poly3 _poly  = new Poly3();
        // The extensions lengthen the body on their own ends. The profile starts at -(half the length
        // plus the begin extension), so the unextended body is centred on the origin.
        double _off  = 0.5 * _lenX + _exBegin;
        _lenX += _exBegin + _exEnd;
        double _alpha = 0;
        
        // Points start at (-_off, width, 0) and run around the ellipse in steps of 2π/count.
        for(int _i = 0; _i < _count; _i++)
        {
          _poly.Points.Add(new Vector3(-_off, _width * Math.Cos(_alpha), _height * Math.Sin(_alpha)));
          _alpha += _rad;
        }  

        // create solid
        Solid sol = new Solid();
        sol.Sweep(_poly, new Vector3(_lenX, 0, 0), this.mMatID, this.mMatID, this.mMatID); 

        // gutter ?
        double _minWH = Math.Min(_width, _height);  // main solid from edges
        // Hollowing needs a thickness above 1E-5 and below a third of the smaller semi-axis.
        // Diameters 60 and 30 give semi-axes 30 and 15, so thick must stay under 5; otherwise the
        // body stays solid.
        if(_thick > 1E-5 && _thick < _minWH/3)  // make a gutter        
        {
          // The inner ellipse keeps a wall of thick on both axes; with the numbers above and thick
          // 4, its semi-axes are 26 and 11.
          double _ellWidth = _width - _thick;
          double _ellHeight = _height - _thick;
          
          // poly
          Poly3 _poly1  = new Poly3();
          // The inner sweep is 0.1 longer and starts 0.05 before -_off, so it pokes through
          // both ends of the outer body.
          _alpha = 0; _lenX += 0.1;
          for(int _i = 0; _i < _count; _i++)
          {
            _poly1.Points.Add(new Vector3(-_off - 0.05, _ellWidth * Math.Cos(_alpha), _ellHeight * Math.Sin(_alpha)));
            _alpha += _rad;
          }  

          Solid sol1 = new Solid();
          sol1.Sweep(_poly1, new Vector3(_lenX, 0, 0), this.mMatID, this.mMatID, this.mMatID); 
          sol.Difference(sol1);
        }

        // out of copy
        Matrix34 _temp = new Matrix34(globMatrix);
        sol.Transform(new Matrix4(_temp));

        this.mSolid = new SolidObj(_temp, this, sol, null);
        return true;
      }
      catch
      {
        // Any exception during building gives false, and mSolid is then left as it was.
        return false;
      }
    }
    #endregion Solid
  }
}
