/*
 * Builds an L-shaped solid from a box of the full length, including both extensions. A larger box,
 * shifted by the thickness in y and z, is subtracted from it. This leaves two legs of that
 * thickness along the box's low-y and low-z sides.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyNcStruct.Resources;

namespace Brivelin.CyNcStruct.Solids
{
  [Serializable]
  public class Solid_L : NcBaseSolid
  {
    internal Solid_L(NcBaseNode parent)
      : base(parent)
    {
    }

    //---------------------------------------------------------------

    public Solid_L(NcBaseNode parent,
      string name,
      string lenX,
      string widthY,
      string heightZ,
      string thickness,
      string exBegin,
      string exEnd)
      : base(parent)
    {
      Name = name;
      Parameter.SetCapacity(5);   // hier: LenX 
      int id;
      // Thickness is added last, so it is Parameter[5], while the extensions are [3] and [4].
      // CreateSolid reads them by these indices.
      id = Parameter.Add(new NcPara(A.NW.L(819), 0, lenX));          // 819|LenX
      id = Parameter.Add(new NcPara(A.NW.L(961), 0, widthY));        // 961|WidthY
      id = Parameter.Add(new NcPara(A.NW.L(966), 0, heightZ));       // 966|HeightZ
      id = Parameter.Add(new NcPara(A.NW.L(831), 0, exBegin));       // 831|MaterialExBegin
      id = Parameter.Add(new NcPara(A.NW.L(824), 0, exEnd));         // 824|MaterialExEnd
      id = Parameter.Add(new NcPara(A.NW.L(971), 0, thickness));     // 971|Thickness
    }


    //---------------------------------------------------------------
    // Used by SerializationInfo.
    protected Solid_L(System.Runtime.Serialization.SerializationInfo info,
                              System.Runtime.Serialization.StreamingContext context)
      : base(info, context)
    {
    }
    //--------

    public override NcBaseObj Clone(Object parentObj)
    {
      Solid_L node =
        new Solid_L(parentObj as NcBaseNode);
      node.Copy(this);
      return node;
    }

    //--------

    public override bool CreateSolid(Matrix34 globMatrix)
    {
      try
      {
        double  eb = this.Parameter[3].mVal.dVal;
        double  ee = this.Parameter[4].mVal.dVal;
        double  l = Parameter[0].mVal.dVal;
        // The total length includes both extensions. E.g. length 4 with extensions 1 and 0.5 gives
        // 5.5, and the x shift of -0.5*l - eb is then -3.
        double  ltot = l + eb + ee;

        double  w = Parameter[1].mVal.dVal;
        double  h = Parameter[2].mVal.dVal;
        //
        double 	rd = Parameter[5].mVal.dVal;
        // A zero or negative thickness is raised to 0.0001, so the legs never vanish.
        rd =  Util.Max(0.0001, rd);
        //
        Matrix34   trMatrix = Matrix34.Translation(-0.5*l-eb, -0.5*w, -0.5*h)
          *  globMatrix;
      
        //
        Solid   solid = new Solid();
        solid.Box(new Vector3(ltot, w, h), mMatID, mMatID, mMatID);
        //
        Solid   clipSolid = new Solid();
        // The clip box is one unit larger in each direction and moved back 0.5 in x, so it
        // overhangs the part at both ends. It removes everything except material within rd of the
        // low y or low z side.
        clipSolid.Box(new Vector3(ltot+1, w+1, h+1), mMatID, mMatID, mMatID);
        clipSolid.Translate(-0.5, rd, rd);
        solid.Difference( clipSolid);
        //
        solid.Transform(new CyMath.Matrix4(trMatrix));

        // The solid and the SolidObj both use the translated matrix, not globMatrix itself.
        mSolid = new SolidObj(trMatrix, this, solid, null);
        return true;
      }
      catch
      {
        return false;
      }
    }
  } //ende
}
