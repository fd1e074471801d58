/*
 * Builds a solid between z = -height/2 and z = +height/2, bounded on one side by two planes
 * through the origin that meet in a V-shaped edge. A flat face at the smallest x closes the other
 * side. Each plane's normal starts on the Y axis and is turned by its own angle and pitch.
 * CreateSolid clones the global matrix, lets CreateVCut build and transform the faces, and wraps a
 * non-null result.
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
  public class SolidVCut : NcBaseSolid
  {
    internal SolidVCut(NcBaseNode parent)
      : base(parent)
    {
    }

    //---------------------------------------------------------------

    public SolidVCut(NcBaseNode parent,
      string name,
      string lenX,
      string widthY,
      string heightZ,
      string angleL,
      string pitchL,
      string angleR,
      string pitchR
      )
      : base(parent)
    {
      mName = name;
      mParameter.SetCapacity(7);   
      int id;
      id = mParameter.Add(new NcPara(A.NW.L(819), 0, lenX));      
      id = mParameter.Add(new NcPara(A.NW.L(961), 0, widthY));  
      id = mParameter.Add(new NcPara(A.NW.L(966), 0, heightZ));      
      //
      id = mParameter.Add(new NcPara(A.NW.L(2299), 0, angleL));      // 2299|AngleLeft
      id = mParameter.Add(new NcPara(A.NW.L(2285), 0, pitchL));      // 2285|PitchLeft
      id = mParameter.Add(new NcPara(A.NW.L(2306), 0, angleR));      // 2306|AngleRight
      id = mParameter.Add(new NcPara(A.NW.L(2292), 0, pitchR));      // 2292|PitchRight
    }


    //---------------------------------------------------------------
    // Used by SerializationInfo.
    protected SolidVCut(SerializationInfo info,
                              StreamingContext context)
      : base(info, context)
    {
    }
    //--------

    public override NcBaseObj Clone(Object parentObj)
    {
      SolidVCut   node = new SolidVCut(parentObj as NcBaseNode);
      node.Copy(this);
      return node;
    }

    //--------

    //
    internal CySolid.Solid CreateVCut(Matrix34 globMatrix)
    {
      try
      {
        double lenX = this.Parameter[0].mVal.dVal;
        double widthY = this.Parameter[1].mVal.dVal;
        double heightZ = this.Parameter[2].mVal.dVal;
        // A near-zero length, width or height yields null, which CreateSolid reports as false.
        if (Util.NearZero(lenX)) return null;
        if (Util.NearZero(widthY)) return null;
        if (Util.NearZero(heightZ)) return null;

        //
        double conv = Math.PI / 180;
        // All four angles are given in degrees.
        double leftAngle = this.Parameter[3].mVal.dVal * conv;
        double pitchL = this.Parameter[4].mVal.dVal * conv;
        double rightAngle = this.Parameter[5].mVal.dVal * conv;
        double pitchR = this.Parameter[6].mVal.dVal * conv;
        //
        Vector3 vecL = new Vector3(0, 1, 0);
        Vector3 vecR = new Vector3(0, -1, 0);
        // vecL starts on +Y and vecR on -Y. Each is turned by the same rotation chain built from
        // its own angle and pitch, with the right pitch taking the opposite sign. The results
        // serve as normals of the two planes through the origin.
        vecL = (Matrix34.RotationZ(pitchL) * Matrix34.RotationY(0,1) * Matrix34.RotationY(-leftAngle)).MultPoint(vecL);
        vecR = (Matrix34.RotationZ(-pitchR)* Matrix34.RotationY(0,1) * Matrix34.RotationY(-rightAngle)).MultPoint(vecR);

        // The cross product of the two normals points along the line where the planes meet. ps[0]
        // and ps[5] are that line's points at the top z = +height/2 and the bottom z = -height/2.
        Vector3 normal = Vector3.CrossProduct(vecR, vecL);
        Vector3[] ps = new Vector3[10];
        if (!Vector3.IntersectionLinePlane(new Vector3(), 
          normal, new Vector3(0, 0, 0.5*heightZ) ,new Vector3(0,0,1), ref ps[0])) return null;
        if (!Vector3.IntersectionLinePlane(new Vector3(), 
          normal, new Vector3(0, 0, -0.5*heightZ) ,new Vector3(0,0,1), ref ps[5])) return null;
        // condition
        double yd = 0.5*widthY;
        double zd = 0.5*heightZ;
        // The side faces sit at least 0.5 beyond the meeting line. E.g. half width 1 and |ps[0].y|
        // = 0.8 give yd = 1.3.
        yd = Util.Max(Util.Abs(ps[0].y) + 0.5, yd);
        yd = Util.Max(Util.Abs(ps[5].y) + 0.5, yd);
       
        // ps[1] and ps[6] are where the top and bottom edges along X at y = +yd hit the left
        // plane. ps[4] and ps[9] are the same at y = -yd with the right plane. Any failed
        // intersection returns null.
        if (!Vector3.IntersectionLinePlane(new Vector3(0, yd, zd), 
          new Vector3(10, yd, zd) ,new Vector3(), vecL, ref ps[1])) return null;
        if (!Vector3.IntersectionLinePlane(new Vector3(0, yd, -zd),
          new Vector3(10, yd, -zd), new Vector3(), vecL, ref ps[6])) return null;
        if (!Vector3.IntersectionLinePlane(new Vector3(0, -yd, zd), 
          new Vector3(10, -yd, zd), new Vector3(), vecR, ref ps[4])) return null;
        if (!Vector3.IntersectionLinePlane(new Vector3(0, -yd, -zd), 
          new Vector3(10, -yd, -zd), new Vector3(), vecR, ref ps[9])) return null;


        //

        double x = 1e+30;
        x = Util.Min(x, ps[0].x);
        x = Util.Min(x, ps[5].x);
        x = Util.Min(x, ps[1].x);
        x = Util.Min(x, ps[9].x);
        x = Util.Min(x, ps[4].x);
        x = Util.Min(x, ps[6].x);

        // The flat back face is at x = -lenX unless a plane point lies further out. E.g. lenX 3
        // and a smallest x of -3.5 put it at -3.6.
        double  outx = -lenX;
        if (x < outx) outx = x-0.1;
        //
        ps[2] = new Vector3(outx, yd, zd);
        ps[3] = new Vector3(outx, -yd, zd);
        ps[8] = new Vector3(outx, -yd, -zd);
        ps[7] = new Vector3(outx, yd, -zd);
        //
        Solid solid = new Solid();
        Poly3List poly3List = new Poly3List();
        Poly3 poly3 = new Poly3();
        // The top face runs in the order meeting point, left edge, two back corners, right edge.
        // The bottom face repeats this order in reverse.
        for (int i = 0; i < 5; i++) poly3.Points.Add(ps[i]);
        int fr = poly3List.Add(poly3);
        poly3 = new Poly3();
        for (int i = 4; i >= 0; i--) poly3.Points.Add(ps[5 + i]);
        int sd = poly3List.Add(poly3);

        // Five side faces join vertex i and its neighbour k on top and bottom. i = 4 wraps to k =
        // 0 and closes the ring with ps4, ps9, ps5, ps0.
        for (int i = 0, n = 5; i < n; i++)
        {
          poly3 = new Poly3();
          int k = i + 1;
          if (k >= n) k = 0;
          poly3.Points.Add(ps[i]);
          poly3.Points.Add(ps[i + n]);
          int pe = poly3.Points.Add(ps[k + n]);
          poly3.Points.Add(ps[k]);
          int de = poly3List.Add(poly3);
        }
        solid.Construct(poly3List, this.mMatID);
        solid.Transform(new CyMath.Matrix4(globMatrix));
        //
        return solid;
      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.Error);
        return null;
      }
    }

    public override bool CreateSolid(Matrix34 globMatrix)
    {
      try
      {
        // The clone is both handed to CreateVCut and stored in the SolidObj.
        Matrix34 nmGlobMatrix = (Matrix34)globMatrix.Clone();
        CySolid.Solid solid = CreateVCut(nmGlobMatrix);
        if (solid != null)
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
  }
}
