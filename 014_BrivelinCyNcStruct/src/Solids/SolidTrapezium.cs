/*
 * Builds a straight prism along X whose two end faces are equal polygons in the Y-Z plane. Each
 * polygon has a bottom edge at z = -height and top corners at y = ±width/2, raised by width/2
 * times the tangent of the left or right pitch. When the two top corners line up through the
 * origin, the section has four corners; otherwise it gains a fifth vertex at y = 0, z = 0.
 * CreateSolid works on a clone of the global matrix and has CreateTrapezium build and transform
 * the faces. A null result makes CreateSolid return false.
 */
using System;
using System.Runtime.Serialization;
using System.ComponentModel.Design.Serialization;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid;
using Brivelin.CyNcStruct.Resources;

namespace Brivelin.CyNcStruct.Solids
{
  [Serializable]
  public class SolidTrapezium : NcBaseSolid
  {
    private SolidTrapezium(NcBaseNode parent)
      : base(parent)
    {
    }

    //---------------------------------------------------------------
    /// <summary>
    /// continues to build a trapezium. You might choose the length, the width and the height of the trapezium. As before you are able to choose the angle of left and right inclination and the pitch.
    /// </summary>
    /// <param name="parent">parent</param>
    /// <param name="name">name</param>
    /// <param name="lenX">length</param>
    /// <param name="widthY">width</param>
    /// <param name="heightZ">height</param>
    /// <param name="pitchL">angle of left inclination</param>
    /// <param name="pitchR">angle of right inclination</param>
    public SolidTrapezium(NcBaseNode parent, string name,
      string lenX,
      string widthY,
      string heightZ,
      string pitchL,
      string pitchR
      )
      : base(parent)
    {
      mName = name;
      mParameter.SetCapacity(5);   // hier: LenX 
      int id;
      id = mParameter.Add(new NcPara(A.NW.L(819), 0, lenX));      // 819|LenX
      id = mParameter.Add(new NcPara(A.NW.L(961), 0, widthY));  // 961|WidthY
      id = mParameter.Add(new NcPara(A.NW.L(966), 0, heightZ));      // 966|HeightZ
      id = mParameter.Add(new NcPara(A.NW.L(2285), 0, pitchL));      // 2285|PitchLeft
      id = mParameter.Add(new NcPara(A.NW.L(2292), 0, pitchR));      // 2292|PitchRight
    }


    //---------------------------------------------------------------
    // Used by SerializationInfo.
    protected SolidTrapezium(SerializationInfo info,
                              StreamingContext context)
      : base(info, context)
    {
    }
    //--------

    public override NcBaseObj Clone(Object parentObj)
    {
      SolidTrapezium node =
        new SolidTrapezium(parentObj as NcBaseNode);
      node.Copy(this);
      return node;
    }

    //--------

    //
    internal CySolid.Solid CreateTrapezium(Matrix34 globMatrix)
    {
      try
      {
        double lenX = this.Parameter[0].mVal.dVal;
        double widthY = this.Parameter[1].mVal.dVal;
        double heightZ = this.Parameter[2].mVal.dVal;
        // A zero length, width or height yields no solid, so CreateSolid returns false.
        if (Util.Abs(lenX) < 1e-08) return null;
        if (Util.Abs(widthY) < 1e-08) return null;
        if (Util.Abs(heightZ) < 1e-08) return null;

        //
        double  conv = Math.PI/180;
        // Pitch parameters are in degrees.
        double  leftAngle = this.Parameter[3].mVal.dVal * conv;
        double  rightAngle = this.Parameter[4].mVal.dVal * conv;
       //
        lenX = lenX/2;
        widthY = widthY/2;

        //
        if (Util.Abs(Util.Cos(leftAngle)) < 1e-08) leftAngle = 0;
        if (Util.Abs(Util.Cos(rightAngle)) < 1e-08) rightAngle = 0;
        // Angles whose cosine is near zero (about ±90 degrees) were reset to 0 just above, so Tan
        // stays finite. dify is the top z at y = +widthY and difz the top z at y = -widthY. E.g.
        // width 2 with pitches 45 and 30 degrees gives 1 and about 0.577.
        double   dify = widthY * Util.Tan(leftAngle);
        double   difz = widthY * Util.Tan(rightAngle);
        double   smaller = Util.Min(dify, difz);
        // Keeps at least 0.1 between the bottom and the lower top corner. E.g. height 0.5 with
        // smaller = -1 gives -0.5, so height becomes 1.1.
        if( heightZ + smaller < 0.1)
        {
          heightZ = Util.Abs(smaller) + 0.1;
        }
        //
        Vector3[]   p = null;
        // When dify = -difz, the line between the two top corners already passes through (0, 0).
        // The extra vertex would be collinear there, so it is left out.
        if (Util.Abs(dify) < 1e-08 && Util.Abs(difz) < 1e-08 || Util.Abs(dify+difz) < 1e-08)
        {
          p = new Vector3[8];
          p[3] = new Vector3(-lenX, widthY, dify);
          p[2] = new Vector3(-lenX, -widthY, difz);
          p[1] = new Vector3(-lenX, -widthY, -heightZ);
          p[0] = new Vector3(-lenX, widthY, -heightZ);
          //
          p[7] = new Vector3(lenX, widthY, dify);
          p[6] = new Vector3(lenX, -widthY, difz);
          p[5] = new Vector3(lenX, -widthY, -heightZ);
          p[4] = new Vector3(lenX, widthY, -heightZ);

        }
        else
        {
          p = new Vector3[10];
          p[4] = new Vector3(-lenX, 0, 0);
          p[3] = new Vector3(-lenX, -widthY, difz);
          p[2] = new Vector3(-lenX, -widthY, -heightZ);
          p[1] = new Vector3(-lenX, widthY, -heightZ);
          p[0] = new Vector3(-lenX, widthY, dify);
          //
          p[9] = new Vector3(lenX, 0, 0);
          p[8] = new Vector3(lenX, -widthY, difz);
          p[7] = new Vector3(lenX, -widthY, -heightZ);
          p[6] = new Vector3(lenX, widthY, -heightZ);
          p[5] = new Vector3(lenX, widthY, dify);
        }
        //
        int   cnt = p.Length/2;
        Solid  solid = new Solid();
        Poly3List   pl = new Poly3List();
        Poly3   poly3 = new Poly3();
        for (int i =0; i < cnt; i++)  poly3.Points.Add(p[i]);
        pl.Add(poly3);
        //
        poly3 = new Poly3();
        // The far face takes its points in reverse, so seen from one direction the two end faces
        // run in opposite orders.
        for (int i = cnt-1; i >=0; i--) poly3.Points.Add(p[cnt+i]);
        int fr = pl.Add(poly3);
        //
        for(int i = 0, n = cnt; i < n; i++)
        {
          poly3 = new Poly3();
          int k = i+1;
          if (k >= n) k = 0;
          poly3.Points.Add(p[i]);
          poly3.Points.Add(p[i+n]);
          int sd =poly3.Points.Add(p[k+n]);
          int pe =poly3.Points.Add(p[k]);
          int rf = pl.Add(poly3);
        }
        solid.Construct(pl, this.mMatID);
        solid.Transform(new CyMath.Matrix4(globMatrix));
        //
        return solid;
      }
      catch( Exception e)
      {
        // Errors are logged with their stack trace and turned into null, which CreateSolid reports
        // as false.
        Logging.Log(this, e.StackTrace, LoggingType.Error);
        return null;
      }
    }    


    public override bool CreateSolid(Matrix34 globMatrix)
    {
      try
      {
        Matrix34 nmGlobMatrix = (Matrix34) globMatrix.Clone();
        CySolid.Solid solid = CreateTrapezium(nmGlobMatrix);
        if(solid != null)
        {
          this.mSolid = new SolidObj(nmGlobMatrix, this, solid, null);
          return true;
        }
        return false;
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
        return false;
      }
    }
  } //end of class
}
