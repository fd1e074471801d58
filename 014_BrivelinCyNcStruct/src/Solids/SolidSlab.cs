/*
 * Describes a prism. Its bottom polygon is held as parallel collections of x and y coordinate
 * parameters and is swept along (dirX, dirY, dirZ) scaled by the length parameter. The coordinate
 * collections travel beside the base-class parameters through serialization, cloning, comparison
 * and parameter evaluation. CreateBottomPoly turns them into a 3D polygon at a given z, dropping
 * repeated points. CreateSolid sweeps that polygon and transforms the result by globMatrix.
 */
namespace Brivelin.CyNcStruct.Solids
{
  using System;
  using System.Runtime.Serialization;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Geo2D;
  using Brivelin.CyMath.Geo3D;
  using Brivelin.CySolid;

  [Serializable]
  public class SolidSlab : NcBaseSolid
	{
    #region Field

    /// <summary>
    /// The i-th x pairs with the i-th y, and CreateBottomPoly indexes y by the x count, so the Y
    /// collection must be at least as long.
    /// </summary>
    internal NcParaCollection mPolyXKoords = new NcParaCollection();
    internal NcParaCollection mPolyYKoords = new NcParaCollection();
    /// <summary>
    /// Distance under which two polygon points count as the same point.
    /// </summary>
    private const double eps = 1E-6;

    #endregion Field

    #region Constructor

    internal SolidSlab(NcBaseNode parent) : base(parent) { }

    internal SolidSlab(NcBaseNode parent, string name, 
      string height, string dirX, string dirY, string dirZ,
      NcParaCollection bottomXKoords, NcParaCollection bottomYKoords) : base(parent)
    {
      mName = name;
      mParameter.SetCapacity(4);

      int _iLength = mParameter.Add(new NcPara("length", 0.0, height));
      mParameter.Add(new NcPara("dirX", 0.0, dirX));
      int _iDirY  = mParameter.Add(new NcPara("dirY", 0.0, dirY));
      int _iDirZ  = mParameter.Add(new NcPara("dirZ", 0.0, dirZ));

      mPolyXKoords = bottomXKoords.Clone();
      mPolyYKoords = bottomYKoords.Clone();
    }

    #endregion Constructor

    #region Serialization

    protected SolidSlab(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      // The keys "solXKoord" and "solYKoord" must stay equal to the ones written in GetObjectData.
      this.mPolyXKoords = (NcParaCollection)info.GetValue("solXKoord",typeof(NcParaCollection));
      this.mPolyYKoords = (NcParaCollection)info.GetValue("solYKoord",typeof(NcParaCollection));
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context) 
    {
      base.GetObjectData(info, context);

      info.AddValue("solXKoord", this.mPolyXKoords);
      info.AddValue("solYKoord", this.mPolyYKoords);
    }
    #endregion Serialization

    #region General
    public override NcBaseObj Clone(object parentObj)
    {
      SolidSlab _newObj = new SolidSlab(parentObj as NcBaseNode);
      _newObj.Copy(this);
      _newObj.mPolyXKoords = this.mPolyXKoords.Clone();
      _newObj.mPolyYKoords = this.mPolyYKoords.Clone();
      return _newObj;
    }

    /// <summary>
    /// Equal only for another SolidSlab whose base parameters match and whose x and y lists have
    /// the same lengths, with every dVal within tol. For example, tol 0.01 accepts 5.000 against
    /// 5.008 but not 5.02.
    /// </summary>
    internal override bool CompareParameter(NcBaseObj obj, double tol)
    {
      SolidSlab _other = obj as SolidSlab;
      if(_other == null) return false;
      if(!base.CompareParameter(obj,tol)) return false;

			int _cnt = this.mPolyXKoords.Count;
      if(_cnt != _other.mPolyXKoords.Count) return false;
      for(int _i = 0; _i < _cnt; _i++)
			{
        if(Util.Abs(mPolyXKoords[_i].mVal.dVal - _other.mPolyXKoords[_i].mVal.dVal) > tol) return false;
			}

			if(mPolyYKoords.Count != _other.mPolyYKoords.Count) return false;
      for(int _i = 0; _i < mPolyYKoords.Count; _i++)
			{
        if(Util.Abs(mPolyYKoords[_i].mVal.dVal - _other.mPolyYKoords[_i].mVal.dVal) > tol) return false;
			}

      return true;
    }
    
    internal override bool ComputeParameterAndMovements()
		{
      try
      {
        // The base result is not used; the method returns true unless an exception is thrown.
        bool _bRes = base.ComputeParameterAndMovements();
        
        // evaluate mPolyX/YKoords
        NcBaseObj _par = this.mParentObj as NcBaseObj;
        // Coordinates are evaluated against the parent's parameters, or against null when the
        // parent is not an NcBaseObj.
        NcParaCollection _parCol = null; if(_par != null) _parCol = _par.Parameter;

        foreach(NcPara _para in this.mPolyXKoords)
          _para.ComputeValues(this, _parCol);

        foreach(NcPara _para in this.mPolyYKoords)
          _para.ComputeValues(this, _parCol);

        return true;
      }
      catch
      { return false; }
    }
    #endregion General

    #region Solid

    /// <summary>
    /// Returns the polygon at z = dist. An empty X list makes Points[0] throw.
    /// </summary>
    internal Poly3 CreateBottomPoly(double dist)
		{
      Poly2 _poly = new Poly2();
      int _cnt    = mPolyXKoords.Count;
      for(int _i = 0; _i < _cnt; _i++)
			{
        int _xx = _poly.Points.Add(new Vector2(mPolyXKoords[_i].mVal.dVal, mPolyYKoords[_i].mVal.dVal));
      }
      _poly.Winding = Util.WindingRule.None;

      int _ptCnt  = _poly.Points.Count;
      Poly3 _bPoly = new Poly3();
			
			// First point
			Vector2 _point = _poly.Points[0];
      int _iAdd1 = _bPoly.Points.Add(new Vector3(_point.x, _point.y, dist));

      for(int _i = 1; _i < _ptCnt; _i++)
			{
        Vector2 _nextPt = _poly.Points[_i];
        // A point equal within eps to the previously kept point is skipped.
        if(Math.Abs(_nextPt.x - _point.x) <= eps)
				{
          if(Math.Abs(_nextPt.y - _point.y) <= eps) continue;
				}

        // Check if axis exists in poly 
        for(int _j = _bPoly.Points.Count - 1; _j >= 0; _j--) // Edge Near to current point
				{
          Vector3 _ptOld = _bPoly.Points[_j];
          // A point matching any kept point ends the polygon, and later points are ignored; (0,0),
          // (10,0), (10,5), (0,0) gives three points.
          if(Math.Abs(_ptOld.x - _nextPt.x) < eps)
					{
            if(Math.Abs(_ptOld.y - _nextPt.y) < eps)
						{
              return _bPoly;
						}
					}
				}

        _bPoly.Points.Add(new Vector3(_nextPt.x, _nextPt.y, dist));
        _point = _nextPt;
      }

      return _bPoly;
		}

    public override bool CreateSolid(Matrix34 globMatrix)
    {
      try
      {
        Poly3 _bPoly = CreateBottomPoly(0.0);

        // values
        // direction Height X
        Vector3 _dir   = new Vector3(this.Parameter[1].mVal.dVal, this.Parameter[2].mVal.dVal, this.Parameter[3].mVal.dVal);
        // The direction is scaled, not normalised: dir (0,0,1) with length 20 sweeps 20 along z,
        // and dir (0,0,2) would sweep 40.
        double _height = this.Parameter[0].mVal.dVal;
        // length
        _dir *= _height;
        
        Solid _solid = new Solid();
        _solid.Sweep(_bPoly, _dir, this.mMatID, this.mMatID, this.mMatID);
        _solid.Transform(new Matrix4(globMatrix));

        this.mSolid = new SolidObj(globMatrix, this, _solid, null);
        return true;
      }
      catch
      {
        return false;
      }
    }
    #endregion Solid

    #region Public Methods

    /// <summary>
    /// Replaces both coordinate collections with fixed values from poly, named "An_x_e_&lt;i&gt;"
    /// and "An_y_e_&lt;i&gt;"; polygons with fewer than three points leave the collections
    /// unchanged.
    /// </summary>
    public void SetBottomPolyKoords(Poly2 poly)
		{
      if(poly.Points.Count < 3) return;

      NcParaCollection _col1 = new NcParaCollection();
      NcParaCollection _col2 = new NcParaCollection();

      for(int _i = 0; _i < poly.Points.Count; _i++)
			{
        string _name = _i.ToString();

        int _xx = _col1.Add(new NcPara("An_x_e_" + _name, poly.Points[_i].x, null));
        int _yy = _col2.Add(new NcPara("An_y_e_" + _name, poly.Points[_i].y, null));
			}

      this.mPolyXKoords = _col1;
      this.mPolyYKoords = _col2;
		}
    

    #endregion Public Methods 
  }

}
