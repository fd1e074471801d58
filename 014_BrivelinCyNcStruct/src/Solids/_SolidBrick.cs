/*
 * Box-shaped solids. SolidBrick is a box of lenX by widthY by heightZ, centred on the origin
 * before globMatrix applies. SolidBrickEx keeps that layout but lengthens the box along X, by
 * exBegin at the negative end and exEnd at the positive end. Both build the box with Solid.Box and
 * transform it by a matrix that first centres it and then applies globMatrix. Each stores that
 * matrix with the solid in mSolid, and parameters are read by the constructors' index order.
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
  public class SolidBrick : NcBaseSolid
	{
    #region Constructor
    internal SolidBrick(NcBaseNode parent) : base(parent) { return; }


    public SolidBrick(NcBaseNode parent, string name, string lenX, string widthY, string heightZ) : base(parent)
    {
      mName = name;
      mParameter.SetCapacity(3);

      // length
      int _iPosLenX   = mParameter.Add(new NcPara("lenX", 0.0, lenX));
      // width
      int _iPosWidthY = mParameter.Add(new NcPara("widthY", 0.0 ,widthY));
      // height
      int _iPosHeightZ= mParameter.Add(new NcPara("heightZ", 0.0,  heightZ));
    }

    #endregion Constructor

    #region Serialization

    protected SolidBrick(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      return;
    }

    #endregion Serialization

    #region General

    public override NcBaseObj Clone(object parentObj)
    {
      SolidBrick _newObj = new SolidBrick(parentObj as NcBaseNode);
      _newObj.Copy(this);
      return _newObj;
    }
    #endregion General

    #region Solid
    /// <summary>
    /// Builds the box face by face instead: corners are placed around the origin, each is
    /// transformed by globMatrix, and they are joined into six quads for Construct. Any failure
    /// returns null.
    /// </summary>
    private Solid CreateSolid(Matrix34 globMatrix, Vector3 dim)
		{
      try 
      {
        Solid _sol = new Solid();

        double _dX = dim.x;
        double _dY = dim.y;
        double _dZ = dim.z;
        
        Poly3List _pList = new Poly3List();
        
        Vector3[] _box = new Vector3[8];        
        // Corners 0 to 3 lie at x = -dX/2 and corners 4 to 7 at x = +dX/2 with the same y,z
        // pattern, so corner i+4 sits opposite corner i.
        _box[0] = new Vector3(-0.5 * _dX, -0.5 * _dY, -0.5 * _dZ);
        _box[1] = new Vector3(-0.5 * _dX, 0.5 * _dY,  -0.5 * _dZ); 
        _box[2] = new Vector3(-0.5 * _dX, 0.5 * _dY,   0.5 * _dZ); 
        _box[3] = new Vector3(-0.5 * _dX, -0.5 * _dY,  0.5 * _dZ); 
        _box[4] = new Vector3( 0.5 * _dX, -0.5 * _dY, -0.5 * _dZ); 
        _box[5] = new Vector3( 0.5 * _dX, 0.5 * _dY,  -0.5 * _dZ); 
        _box[6] = new Vector3( 0.5 * _dX, 0.5 * _dY,   0.5 * _dZ); 
        _box[7] = new Vector3( 0.5 * _dX, -0.5 * _dY,  0.5 * _dZ); 

        Poly3 _poly = new Poly3(); 

        // The -x face is taken in reverse order (3,2,1,0), so its winding is opposite to the +x
        // face taken as 4,5,6,7.
        for(int _i = 3; _i >= 0; _i--) // start for oriantation
          _poly.Points.Add(globMatrix.MultPoint(_box[_i]));
        _pList.Add(_poly);

        _poly = new Poly3(); 
        for(int _i = 0; _i < 4; _i++)   // back
          _poly.Points.Add(globMatrix.MultPoint(_box[4+_i]));
        _pList.Add(_poly);

        {
          int _cnt = 4;
          for(int _i = 0; _i < _cnt; _i++)    // sides
          {
            _poly = new Poly3();
            int _i0 = _i + 1;
            // Wrapping i0 closes the ring, so for i = 3 the side uses corners 3, 0, 4 and 7.
            if(_i0 >= _cnt) _i0 = 0;  // first axis (cycle)

            _poly.Points.Add(globMatrix.MultPoint(_box[_i]));        // first axis
            _poly.Points.Add(globMatrix.MultPoint(_box[_i0]));
            _poly.Points.Add(globMatrix.MultPoint(_box[_i0 + _cnt]));
            _poly.Points.Add(globMatrix.MultPoint(_box[_i + _cnt]));
          
            int _xx = _pList.Add(_poly);
          }
        }
         
        _sol.Construct(_pList, this.mMatID);
        
        return _sol;
      }
      catch
      { return null; }
		}

    public override bool CreateSolid(Matrix34 globMatrix)
    {
      try
      {
    	// Brick      

	      // values
        double _dX    = this.Parameter[0].mVal.dVal;
        double _dY    = this.Parameter[1].mVal.dVal;
        double _dZ    = this.Parameter[2].mVal.dVal;

        // shift to origin
        Matrix34 _globMatrix = Matrix34.Translation	(-0.5 * _dX, -0.5 * _dY, -0.5 * _dZ) * globMatrix;

        // create solid
        Solid sol = new Solid();
        // The half-size shift in the matrix centres the box; for example, 100 by 40 by 20 spans x
        // -50..50, y -20..20 and z -10..10.
        sol.Box(new Vector3(_dX, _dY, _dZ), this.mMatID, this.mMatID, this.mMatID); 

        // transscale it
        sol.Transform(new Matrix4(_globMatrix));
        // mSolid stores the shifted matrix rather than globMatrix.
        this.mSolid = new SolidObj(_globMatrix, this, sol, null);
        return true;
      }
      catch
			{ return false; }
    }
    #endregion Solid
  }

  [Serializable]
  public class SolidBrickEx : SolidBrick
	{
    #region Constructor

    internal SolidBrickEx(NcBaseNode parent) : base(parent) { return; }


    public SolidBrickEx(NcBaseNode parent, string name, string lenX, string widthY, string heightZ, 
      string exBegin, string exEnd) : base(parent)
    {
      mName = name;
      mParameter.SetCapacity(5);

      // length
      int _iPosLenX   = mParameter.Add(new NcPara("lenX", 0.0, lenX));
      // width
      int _iPosWidthY = mParameter.Add(new NcPara("widthY", 0.0 ,widthY));
      // height
      int _iPosHeightZ= mParameter.Add(new NcPara("heightZ", 0.0,  heightZ));

      // exBegin
      int _iPosExB    = mParameter.Add(new NcPara("exBegin", 0.0, exBegin));
      // exEnd
      int _iPosExE    = mParameter.Add(new NcPara("exEnd", 0.0, exEnd));
      
    }

    #endregion Constructor

    #region Serialization

    protected SolidBrickEx(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      return;
    }

    #endregion Serialization

    #region General

    public override NcBaseObj Clone(object parentObj)
    {
      SolidBrickEx _newObj = new SolidBrickEx(parentObj as NcBaseNode);
      _newObj.Copy(this);
      return _newObj;
    }
    #endregion General

    #region Solid

    /// <summary>
    /// The extensions are read from indices 3 and 4, which exist only in the layout made by the
    /// five-parameter constructor.
    /// </summary>
    public override bool CreateSolid(Matrix34 globMatrix)
    {
      try
      {
        // Brick      

        // values
        double _exBegin= this.Parameter[3].mVal.dVal;
        double _exEnd  = this.Parameter[4].mVal.dVal;
        double _lenX   = this.Parameter[0].mVal.dVal;
        // Example: lenX 100, exBegin 10 and exEnd 30 give a box 140 long shifted by -60, so it
        // runs from x -60 to 80 while the unextended 100 stays centred.
        double _lenXex = _lenX + _exBegin + _exEnd;
        double _dY     = this.Parameter[1].mVal.dVal;
        double _dZ     = this.Parameter[2].mVal.dVal;

        // shift to origin
        Matrix34 _globMatrix = Matrix34.Translation	(-0.5 * _lenX - _exBegin, -0.5 * _dY, -0.5 * _dZ) * globMatrix;

        // create solid
        Solid sol = new Solid();
        sol.Box(new Vector3(_lenXex, _dY, _dZ), this.mMatID, this.mMatID, this.mMatID); 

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
