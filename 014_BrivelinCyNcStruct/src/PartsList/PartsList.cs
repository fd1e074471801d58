/*
 * Groups solid nodes from a node tree into a timber parts list. TimberList.Create collects nodes
 * that match a filter and measures each node's solid by its local bounding box. It wraps each
 * measured node in a TimberPart and compares that part with the parts already collected. A node
 * that matches an existing part joins that part's node list; otherwise the new part is added. The
 * first node of each part supplies the name and attribute used in every later comparison.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.CyNcStruct.Resources;

namespace Brivelin.CyNcStruct.PartsList
{
  public  class  PartBaseObj
  {
    /// <summary>
    /// Nodes represented by this part: index 0 is the reference node, and any further entries are
    /// nodes merged in as equal parts.
    /// </summary>
    internal NcBaseObjCollection  mNodeRefList;
    /// <summary>
    /// Stays -1 until it is set through PosNumber.
    /// </summary>
    internal  int    mPosNumber = -1;
    //
    internal PartBaseObj(NcNode node)
    {
      this.mNodeRefList = new  NcBaseObjCollection();
      // A null node leaves the list empty, so Cnt is 0 and NodeRef returns null.
      if(node != null) { int dd = mNodeRefList.Add(node);}
    }

    public  NcBaseObjCollection  NodeRefList
    {
      get{ return mNodeRefList;}
    }

    public  NcNode  NodeRef
    {
      get{ if (this.Cnt > 0)return this.mNodeRefList[0] as NcNode; return null;}
    }

    public  int  Cnt
    {
      get{ if (this.mNodeRefList != null) return this.mNodeRefList.Count; return 0;}
    }

    public  int  PosNumber
    {
      get{ return mPosNumber;}
      set { this.mPosNumber = value;}
    }
  }
  
  //=====================
  public  class  PartBaseObjCollection :  System.Collections.CollectionBase
  {
    public  PartBaseObjCollection()
    {
    }
    internal  int  Add(PartBaseObj  obj)
    {
      return List.Add (obj);
    }

    internal  int  IndexOf(PartBaseObj  obj)
    {
      return List.IndexOf(obj);
    }

    internal  void  Remove(PartBaseObj  obj)
    {
      List.Remove(obj);
    }

    internal  void  Insert(PartBaseObj  obj,   int index)
    {
      List.Insert(index, obj);
    }

    public  PartBaseObj  this[int i]
    {
      get{ return (PartBaseObj) List[i];}
      set{ List[i] = value;}
    }
  }
  
  //=====================
  //=====================
  //=====================

  public  class  TimberPart : PartBaseObj
  {
    private  Vector3   mSize;
    private  string    mMatID = "";
    
    internal TimberPart(NcNode node, 
      Vector3   isize, string  matID):
     base(node)
    {
      // The box extent is the starting size. A parameter found on the node under either key below
      // replaces the measured y or z extent, while x always comes from the box.
      this.mSize = new Vector3(isize);
      //
      if (node.Parameter.Find(A.NW.L(961)) != null)
      {
        this.mSize.y = node.Parameter.FindDouble(A.NW.L(961));  // 961|WidthY
      }
      if (node.Parameter.Find(A.NW.L(966))!= null)
      {
        this.mSize.z = node.Parameter.FindDouble(A.NW.L(966));    // 966|HeigthZ
      }
      this.mMatID = matID;
    }

    /// <summary>
    /// True when both reference nodes lack the attribute, or both have it with values equal when
    /// case is ignored. False when only one has it or the values differ.
    /// </summary>
    private  bool  MarkstFormCmp(TimberPart other)
    {
      NcAttribute  at0 = this.NodeRef.Attributes.Find (A.NW.L(2313));
      NcAttribute  at1 = other.NodeRef.Attributes.Find(A.NW.L(2313));
      if(at0 != null)
      {
        if(at1 != null)
        {
          if(string.Compare(at0.mVal, at1.mVal, true) != 0) return false;
        }
        else
        {
          return false;
        }
      }
      else
      {
        if(at1 != null)
        {
            return false;
        }
      }
      return true;
    }
    //
    internal bool   IsCmp(TimberPart other, double tol)
    {
      // Single-tolerance form. All three extents must agree within tol, and a difference exactly
      // equal to tol still matches. Then the material ID must be equal as an exact string, the
      // node names must match in a case-sensitive compare, and the marking attribute must match.
      if(Util.Abs(mSize.x-other.mSize.x) > tol) return false;
      if(Util.Abs(mSize.y-other.mSize.y) > tol) return false;
      if(Util.Abs(mSize.z-other.mSize.z) > tol) return false;
      if(this.mMatID != other.mMatID) return false;
      if(string.Compare(NodeRef.Name, other.NodeRef.Name) != 0) return false;
      //
      if(!MarkstFormCmp(other)) return false;
      return true;
    }
    
    //
    internal bool   IsCmp(TimberPart other, double tol, double tol1)
    {
      // Same checks as above, except that length x uses tol while the cross-section extents y and
      // z use tol1. This lets Create match lengths loosely and cross-sections tightly.
      if(Util.Abs(mSize.x - other.mSize.x) > tol) return false;
      if(Util.Abs(mSize.y - other.mSize.y) > tol1) return false;
      if(Util.Abs(mSize.z - other.mSize.z) > tol1) return false;
      if(this.mMatID != other.mMatID) return false;
      if(string.Compare(NodeRef.Name, other.NodeRef.Name) != 0) return false;
      //
      if(!MarkstFormCmp(other)) return false;
      return true;
    }
    
    public Vector3   Size
    {
      get{ return this.mSize;}
    }

    public  string    MatID
    {
      get{ return this.mMatID;}
    }

    public  double    Volume
    {
      // Box volume from the three extents, e.g. size (2, 0.1, 0.2) gives 0.04.
      get{ return this.mSize.x*this.mSize.y*this.mSize.z;}
    }

    public  double   SurfaceValue 
    {
      // Surface of the box: for (2, 0.1, 0.2) it is 2*(0.2 + 0.4 + 0.02) = 1.24.
      get{ return 2*(this.mSize.x*this.mSize.y+this.mSize.x*this.mSize.z+this.mSize.y*this.mSize.z);}
    }
  }

  //=================================
  
  public  class  TimberPartCollection :  System.Collections.CollectionBase
  {
    public  TimberPartCollection()
    {
    }
    internal  int  Add(TimberPart  obj)
    {
      return List.Add (obj);
    }

    public  TimberPart  this[int i]
    {
      get{ return (TimberPart) List[i];}
      set{ List[i] = value;}
    }

    internal TimberPart   ContainsPart(TimberPart  CmpPart, double  tol, double tol1)
    {
      // Linear scan in insertion order. The first matching part is returned, so an earlier part
      // wins when several would match.
      foreach (TimberPart  part in this.List)
      {
        if(CmpPart.IsCmp(part, tol, tol1))
        {
          return part;
        }
      }
      return null;
    }
  }

  public  class TimberList
  {
    private  NcTree   mTree;
    //
    public TimberList(NcTree t)
    {
      this.mTree = t;
    }
    //
    public  TimberPartCollection    Create()
    {
      try
      {
        TimberPartCollection  timberCollection = new TimberPartCollection();
        NcNodeFilterCollection  nfc = new NcNodeFilterCollection();
        NcBaseObjCollection  partCollection = new NcBaseObjCollection();
        int  int1 = nfc.Add(new NcNodeFilterPair(10000, 11000));  // 'solids'
        // FindNodes fills partCollection starting at the root. When it returns false, the empty
        // collection is returned.
        if(this.mTree.FindNodes(this.mTree.Root, nfc, ref partCollection))
        {
          //
          Vector3   v1, v2, vec;
          foreach(Object o1 in partCollection)
          {
            NcNode    node = o1 as NcNode;
            Solids.SolidObj   itfsolid =  node.SolidObject;
            if(itfsolid != null)
            {
              // Nodes without a solid or without a local box are skipped and appear in no part.
              if(itfsolid.GetLocalBox(out v1, out v2))
              {
                vec = v2 -v1;
                TimberPart  part1 = new TimberPart(node, vec, node.GetAttributeVal("MatID"));
                //
                TimberPart  prevPartInCollection = timberCollection.ContainsPart(part1, 0.050, 0.0001);
                
                // Lengths may differ by up to 0.05, and width and height by up to 0.0001. E.g.
                // pieces 2.00 and 2.04 long with equal cross-section, material, name and marking
                // merge, while 2.00 and 2.06 stay separate parts.
                if (prevPartInCollection == null)
                {
                  int dd = timberCollection.Add(part1);
                }
                else
                {
                  // The node is appended to the matching part, whose size stays that of its first
                  // node.
                  int ff = prevPartInCollection.NodeRefList.Add(node);
                }
              }
            }
          }
        }
        return timberCollection;
      }
      catch(Exception e999)
      {
        // Any exception discards the partial list: only the stack trace is logged and the caller
        // gets null.
        Logging.Log(this, e999.StackTrace, LoggingType.Error);
        return null;
      }
    }
  }// ende
}
