/*
 * Defines a prism whose cross-section is a polygon in the Y-Z plane. The polygon is held as two
 * parameter lists, where entry k of each gives the y and z of vertex k.
 * ComputeParameterAndMovements evaluates those entries in the parent's parameter context.
 * CreateSolid then reads their values, builds the polygon at the negative half length and sweeps
 * it along X by the full length. Serialization, Clone and CompareParameter all carry both lists
 * alongside the base parameters.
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
  public class SolidPolyCrossSection : NcBaseSolid
  {
    //
    internal NcParaCollection mPolyYKoords = new NcParaCollection();
    /// <summary>
    /// Must stay the same length as mPolyYKoords, because Create3DPoly takes the count from the Y
    /// list and indexes this one with it.
    /// </summary>
    internal NcParaCollection mPolyZKoords = new NcParaCollection();

    internal SolidPolyCrossSection(NcBaseNode parent)
    :
      base(parent)
    {
    }

    //---------------------------------------------------------------

    internal SolidPolyCrossSection(NcBaseNode parent,
      string   name,
      string   lenX,
      string   material,
      string   mill,
      NcParaCollection kolsY,
      NcParaCollection kolsZ)
    : base(parent)
    {
      mName = name;
      mParameter.SetCapacity(3);   // hier: LenX 
      int   id;
      // Parameter[0] is the length that CreateSolid reads. The other two entries are not used by
      // the geometry code here.
      id = mParameter.Add(new NcPara(A.NW.L(819), 0, lenX));      // 819|LenX
      
      id = mParameter.Add(new NcPara(A.NW.L(831), 0, material));  // 831|MaterialExBegin
      id = mParameter.Add(new NcPara(A.NW.L(824), 0, mill));      // 824|MaterialExEnd

      mPolyYKoords = kolsY.Clone();
      mPolyZKoords = kolsZ.Clone();
    }

    //---------------------------------------------------------------
    
    // Used by SerializationInfo.
    protected SolidPolyCrossSection(SerializationInfo info,
                              StreamingContext context)
    : base(info, context)
    {
      //
      mPolyYKoords = (NcParaCollection) info.GetValue(A.NW.L(2239), typeof(NcParaCollection));
      // These keys must match those written in GetObjectData, or GetValue throws on load.
      mPolyZKoords = (NcParaCollection) info.GetValue(A.NW.L(2262), typeof(NcParaCollection));
    }

    //---------------------------------------------------------------
    
    public override void GetObjectData(
       SerializationInfo info, StreamingContext context)
    {
       base.GetObjectData(info, context);
       //
       info.AddValue (A.NW.L(2239), mPolyYKoords);
       info.AddValue (A.NW.L(2262), mPolyZKoords);
    }

    //--------


    public override NcBaseObj Clone(Object parentObj)
    {
      SolidPolyCrossSection node = 
        new SolidPolyCrossSection(parentObj as NcBaseNode);
      // Copy brings over the base state, and the coordinate lists are then set to clones of this
      // instance's lists.
      node.Copy(this);
      //
      node.mPolyYKoords = this.mPolyYKoords.Clone();
      node.mPolyZKoords = this.mPolyZKoords.Clone();
      //
      return node;
    }

    //--------

    internal override bool CompareParameter(NcBaseObj other, double tol)
    {
      SolidPolyCrossSection o = other as SolidPolyCrossSection;
      if(o == null) return false;
      //
      if (!base.CompareParameter(other, tol)) return false;

      //
      if (this.mPolyYKoords.Count != o.mPolyYKoords.Count) return false;
      // Vertices are compared pairwise by index. The same polygon listed from a different start
      // vertex, or with a different count, compares unequal.
      for(int i=0; i<this.mPolyYKoords.Count; i++)
      {
        if ( Util.Abs(this.mPolyYKoords[i].mVal.dVal - o.mPolyYKoords[i].mVal.dVal) > tol) return false;
      }
      //
      if (this.mPolyZKoords.Count != o.mPolyZKoords.Count) return false;
      for(int i=0; i<this.mPolyZKoords.Count; i++)
      {
        if ( Util.Abs(this.mPolyZKoords[i].mVal.dVal - o.mPolyZKoords[i].mVal.dVal) > tol) return false;
      }
      //
      return true;
    }

    internal override bool ComputeParameterAndMovements()
    {
      try
      {
        base.ComputeParameterAndMovements();
        //
       NcBaseObj   parentSolid = this.mParentObj as NcBaseObj;
       NcParaCollection localParas = null;
        // Coordinates are computed against the parent's parameters when the parent is an
        // NcBaseObj, and with null otherwise.
        if( parentSolid != null)
        {
          localParas = parentSolid.Parameter;
        }

        //
        foreach(NcPara para in this.mPolyYKoords)
        {
          para.ComputeValues(this, localParas);
        }
        //
        foreach(NcPara para in this.mPolyZKoords)
        {
          para.ComputeValues(this, localParas);
        }
        return true;
      }
      catch
      {
        // Any exception, in the base step or in any coordinate, aborts the remaining ones and
        // reports false.
        return false;
      }
    }


    internal Brivelin.CyMath.Geo3D.Poly3 Create3DPoly(double x)
    {
      Brivelin.CyMath.Geo2D.Poly2 poly2 = new Brivelin.CyMath.Geo2D.Poly2();
      int n = this.mPolyYKoords.Count;
      for (int k=0; k<n; k++) 
      {
        int i = poly2.Points.Add(new Brivelin.CyMath.Vector2(mPolyYKoords[k].mVal.dVal, mPolyZKoords[k].mVal.dVal));
      }
      poly2.Winding = Util.WindingRule.None;

      // x-Koordinate für 3D-Poly einsetzen

      Brivelin.CyMath.Geo3D.Poly3 poly3 = new Brivelin.CyMath.Geo3D.Poly3();
      foreach(Vector2 v2 in poly2.Points)
      {
        // Each 2D point (y, z) becomes (x, y, z), so the whole polygon lies in the plane at the
        // given x.
        poly3.Points.Add(new Vector3(x, v2.x, v2.y));
      }

      return poly3;

    }

    //
    public override bool CreateSolid(Matrix34 globMatrix)
    {
      try
      {

        // Bestimmen der Profilkontur 

        double length = this.Parameter[0].mVal.dVal;

        // Poly3 wird im negativen Bereich erzeugt, 
        // wegen Sweep mit Mittelpunkt im Zentrum 
        Brivelin.CyMath.Geo3D.Poly3 poly3 = Create3DPoly(-0.5 * length); 

        //
        double nVal = length;
        
        // The polygon sits at -length/2 and is swept by this vector. E.g. length 4 puts the
        // section at x = -2, and the swept solid ends at x = 2, centred on the origin before the
        // global transform.
        Vector3 refVec = new Vector3(nVal, 0, 0);
        Solid solid = new Solid();
        solid.Sweep(poly3, refVec, this.mMatID, this.mMatID, this.mMatID);
        solid.Transform(new Matrix4(globMatrix));
        
        // The SolidObj keeps the untouched global matrix together with the transformed solid. Any
        // exception leaves mSolid as it was and returns false.
        mSolid = new SolidObj(globMatrix, this, solid, null);
        return true;
      }
      catch
      {
        return false;
      }
    }
    //--------------------
    
    public void SetCrossPolyKoords( Brivelin.CyMath.Geo2D.Poly2  polyCross)
    {
      // if none are coming, then do not change the ones existing
      if(polyCross.Points.Count < 3) return;

      NcParaCollection ypara = new NcParaCollection();
      NcParaCollection zpara = new NcParaCollection();
      for(int i = 0; i < polyCross.Points.Count; i++)
      {
         string  s = i.ToString();
        // Each vertex gets a parameter named by its key plus its index, with the point's
        // coordinate as the value. E.g. vertex 3 gets the key followed by "3".
        int idy = ypara.Add(new NcPara(A.NW.L(1550) + s, polyCross.Points[i].x, null));
        int idz = zpara.Add(new NcPara(A.NW.L(1610) + s, polyCross.Points[i].y, null));
      }
      // Both lists are replaced together, so their counts stay equal for Create3DPoly.
      mPolyYKoords = ypara;
      mPolyZKoords = zpara;
    }
  } //ende
}
