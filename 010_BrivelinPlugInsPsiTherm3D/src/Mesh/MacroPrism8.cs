/*
 * Models an eight-node hexahedral macro element whose nodes 0–3 form one quad ring and nodes 4–7
 * the opposite ring, with node i+4 joined to node i; all geometry is read from the parent detail's
 * MacroMesh through these node indices. GetFaces builds the six quad faces that drawing, boundary
 * detection, visual solids and file output all index into. SetBoundaryFaceInfos must run first: it
 * fills boundaryFaceInds, boundaryFaceFlags and globalFaceIndices, which SetBoundaryFaceFlags,
 * IsOnBoundary, GetBoundarySurfaces, GetBoundaryFacePolys and GetFileStringTyp1 then read. Plane
 * clipping is done by splitting the element into tetrahedra through MacroCuboid and clipping each
 * one.
 */
namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using Brivelin.CyAEC.Elements;
    using Brivelin.PlugIns.PsiTherm3D.Elements3D;
    using Brivelin.MeltaBex.Public;
    using Brivelin.MeltaBex;
    using Brivelin.CyMath;

    using Brivelin.CyMath.Geo3D;
    using Brivelin.CyMath.Collections;
    using Brivelin.CySolid;
    
    /// <summary>
    /// Represents a prism element with 8 nodes.
    /// </summary>
    public class MacroPrism8 : MacroFemEle
    {

      /// <summary>
      /// For each face recorded by SetBoundaryFaceInfos, the index of the matching polygon in the
      /// superEleFaces list given to that call. It is filled in the same order as boundaryFaceInds,
      /// so both arrays run in parallel. It is null until a match is found and is reset on every
      /// call.
      /// </summary>
      private int[] globalFaceIndices;

		  /// <summary>
		  /// Returns the stored array itself, so callers see later resets and can modify its
		  /// entries.
		  /// </summary>
		  public int[] BoundarySuperPolyInds
		  {
			  get
			  {
				  return globalFaceIndices;
			  }
		  }

		public MacroPrism8(ISuperElement3D parent)
            : base(parent)
        {
            // Eight indices into mmesh.coords; the constructors never validate them.
            nodes = new int[8];
        }

        public MacroPrism8(ISuperElement3D parent, int[] nodes)
            : this(parent)
        {
            // Only the first eight entries are copied, so a shorter array throws
            // IndexOutOfRangeException.
            for (int i = 0; i < 8; i++)
                this.nodes[i] = nodes[i];

        }

        public override void GetColorLines(Brivelin.MeltaBex.Public.ISceneNode childVisuObject, Brivelin.MeltaBex.Color4 color)
        {
            // The direct cast throws if parent is not an AECElement, and a parent detail that is
            // not a PsiDetail3DElement becomes null and throws on the DataMacroMesh access.
            MacroMesh mmesh = (((AECElement)parent).Parent as PsiDetail3DElement).DataMacroMesh;

            CyMath.Vector3[] pointList = new CyMath.Vector3[8];
            pointList[0] = mmesh.coords[(nodes[0])].coord;
            pointList[1] = mmesh.coords[(nodes[1])].coord;
            pointList[2] = mmesh.coords[(nodes[2])].coord;
            pointList[3] = mmesh.coords[(nodes[3])].coord;

            pointList[4] = mmesh.coords[(nodes[4])].coord;
            pointList[5] = mmesh.coords[(nodes[5])].coord;
            pointList[6] = mmesh.coords[(nodes[6])].coord;
            pointList[7] = mmesh.coords[(nodes[7])].coord;


            // Each pass draws one edge of ring 0–3, the matching edge of ring 4–7 and the
            // connecting edge from node i to node i+4. At i = 3, j wraps to 0 and closes both
            // rings, giving 12 lines in total.
            for (int i = 0; i < 4; i++)
            {

                int j = (i + 1) % 4;
                CreateColoredLine(pointList[i], pointList[j], childVisuObject, color);
                CreateColoredLine(pointList[i + 4], pointList[j + 4], childVisuObject, color);
                CreateColoredLine(pointList[i], pointList[i + 4], childVisuObject, color);

            }

        }

      /// <summary>
      /// Returns the same twelve edges that GetColorLines draws, as node-index pairs: the ring 0–3,
      /// then the ring 4–7, then the four connecting edges.
      /// </summary>
      public override MacroSolidEdge[] GetEdges()
      {
        List<MacroSolidEdge> edgeList = new List<MacroSolidEdge>();
        edgeList.Add(new MacroSolidEdge(nodes[0],nodes[1]));
        edgeList.Add(new MacroSolidEdge(nodes[1],nodes[2]));
        edgeList.Add(new MacroSolidEdge(nodes[2],nodes[3]));
        edgeList.Add(new MacroSolidEdge(nodes[3],nodes[0]));

        edgeList.Add(new MacroSolidEdge(nodes[4],nodes[5]));
        edgeList.Add(new MacroSolidEdge(nodes[5],nodes[6]));
        edgeList.Add(new MacroSolidEdge(nodes[6],nodes[7]));
        edgeList.Add(new MacroSolidEdge(nodes[7],nodes[4]));

        edgeList.Add(new MacroSolidEdge(nodes[0],nodes[4]));
        edgeList.Add(new MacroSolidEdge(nodes[1],nodes[5]));
        edgeList.Add(new MacroSolidEdge(nodes[2],nodes[6]));
        edgeList.Add(new MacroSolidEdge(nodes[3],nodes[7]));
        return edgeList.ToArray();
      }

      /// <summary>
      /// Versucht, das Prism (Prisma) (8-Knoten-Eigenschaft) in mehrere
      /// Tetraeder-Elemente (4-Knoten-Eigenschaft) aufzulösen, sofern möglich.
      /// </summary>
      /// <returns>Liste der entstandenen Tetraeder</returns>
      public List<MacroFemEle> CutUpToTetraeder()
      {
        // The element is handed to the cuboid splitter with its nodes in unchanged order. Any
        // exception, including a result element that is not a MacroFemEle, makes the whole call
        // return null rather than a partial list.
        try
        {
          List<MacroFemEle> retVal =new List<MacroFemEle>();

          MacroCuboid macroBrick8 = new MacroCuboid(this.parent,
            nodes[0], nodes[1], nodes[2], nodes[3],
            nodes[4], nodes[5], nodes[6], nodes[7]);

          List<MacroBaseEle> elements = new List<MacroBaseEle>();
          macroBrick8.CutUpToTetraederFromCuboid(parent, elements);

          foreach (MacroBaseEle mbEle in elements)
          {
            MacroFemEle macroFemEle = (MacroFemEle) mbEle;
            retVal.Add(macroFemEle);
          }
          return retVal;
        }
        catch (Exception)
        {
          return null;
        }
      }

      //##################################
      #region Verfeinerung
      //----------------------------------
      // Verfeinerung
      //----------------------------------
      /// <summary>
      /// Verfeinern des FE-Elements
      /// </summary>
      /// <param name="edgeN1">Ecke 1 (Nummer) der Kurzen Kante</param>
      /// <param name="edgeN2">Ecke 2 (Nummer) der Kurzen Kante</param>
      /// <param name="nodeList"></param>
      public override List<MacroFemEle> Refine(int edgeN1, int edgeN2, List<int> nodeList)
      {
        try
        {
          List<MacroFemEle> retList = new List<MacroFemEle>();


          return retList;
        }
        catch (Exception)
        {
          return null;
        }

      }

      //****************************************************
      #endregion Verfeinerung

      public override MacroSolidSurface[] GetFaces()
      {
        // Face 0 is ring 0–3 listed backwards, face 5 is ring 4–7 listed forwards, and faces 1–4
        // are the sides. Listing the first ring backwards gives it the opposite winding from the
        // second ring.
        MacroSolidSurface[] retVal = new MacroSolidSurface[] { new MacroSolidSurface(new int[4]), 
        new MacroSolidSurface(new int[4]), new MacroSolidSurface(new int[4]), 
        new MacroSolidSurface(new int[4]), new MacroSolidSurface(new int[4]),
        new MacroSolidSurface(new int[4]) };

        for (int i = 0; i < 6; i++)
          retVal[0].type = 0;

        for(int i = 0; i < 4; i++)
        {
          
          retVal[0].indexList[i] = nodes[3-i];
          retVal[5].indexList[i] = nodes[4+i];

        }

        // For side face i+1 the nodes run i, i+1, i+5, i+4. For example, i = 3 gives nodes 3, 0,
        // 4, 7.
        for (int i = 0; i < 4; i++)
        {
          int i1 = (i + 1) % 4;
          retVal[i + 1].indexList[0] = nodes[i];
          retVal[i + 1].indexList[1] = nodes[i1];
          retVal[i + 1].indexList[2] = nodes[i1+4];
          retVal[i + 1].indexList[3] = nodes[i+4];
        }
        return retVal;

      }

      
      /// <summary>
      /// For every face the mesh reports as boundary, the polygon is traced edge by edge, and the
      /// modulo links the last node back to the first.
      /// </summary>
      public override void GetColorLinesOfBoundFaces(bool local, ISceneNode childVisuObject, Color4 color)
      {
        MacroMesh mmesh = parent.ParentDetail.DataMacroMesh;
	  	  MacroSolidSurface[] solidSurfaceArray = this.GetFaces();
		    if (null != solidSurfaceArray)
		    {
			    foreach (MacroSolidSurface mSolidSurface in solidSurfaceArray)
        {
          if (mmesh.IsOnBoundary(mSolidSurface))
          {
            for (int j = 0; j < mSolidSurface.indexList.Length; j++)
            {
              int k = (j + 1) % mSolidSurface.indexList.Length;

              CreateColoredLine(mmesh.coords[mSolidSurface.indexList[j]].coord,
                mmesh.coords[mSolidSurface.indexList[k]].coord, childVisuObject, color);
            }
          }
        }
		  }
      }

      public override void RemoveShortEdges(int typ, MeshSuperElement meshEle)
      {
        
      }

      /// <summary>
      /// Setzt (falls vorhanden) die BoundaryFaceInds. Muss fuer alle Hex8 nach der Verfeinerung gesetzt werden.
      /// </summary>
      public override int SetBoundaryFaceInfos(Poly3ExList superEleFaces)
      {
        // The first pass only checks whether any face lies on the mesh boundary; if none does,
        // both arrays stay null and 0 is returned. fInd counts every face, so the stored indices
        // are GetFaces positions 0–5, not positions among the boundary faces.
        try
        {
          MacroMesh mmesh = parent.ParentDetail.DataMacroMesh;
          bool atSuperBoundary = false;
          boundaryFaceInds = null;
          globalFaceIndices = null;
          MacroSolidSurface[] mhex8Faces = GetFaces();
          foreach (MacroSolidSurface mhex8Face in mhex8Faces)
          {
            if (mmesh.IsOnBoundary(mhex8Face))
            {
              atSuperBoundary = true;
              break;
            }
          }
          if (atSuperBoundary)
          {
            List<int> boundFaceInds = new List<int>();
            List<int> boundGlobalFaceInds = new List<int>();
            int fInd = 0;
            foreach (MacroSolidSurface mhex8Face in mhex8Faces)
            {
              if (mmesh.IsOnBoundary(mhex8Face))
              {
                // The midpoint of the diagonal from node 0 to node 2 stands for the quad face. For
                // example, (0,0,0) and (2,2,0) give (1,1,0); this point is tested against the
                // super-element faces with a fixed tolerance.
                Poly3 retP = IsPointOnPolyEx((mmesh.coords[mhex8Face.indexList[0]].coord +
                  mmesh.coords[mhex8Face.indexList[2]].coord) * 0.5, superEleFaces, 8.999999999999999e-05);
                if (retP != null)
                {
                  MarkBoundaryNodes(mmesh, mhex8Face, retP);
                  boundFaceInds.Add(fInd);
                  // The matched polygon's Tag is cast to Poly3Ex and then searched for in the
                  // list; IndexOf gives -1 if it is not present.
                  boundGlobalFaceInds.Add(superEleFaces.IndexOf((Poly3Ex)retP.Tag));
                }
              }
              fInd++;
            }

            if (boundFaceInds.Count > 0)
            {
              boundaryFaceInds = new int[boundFaceInds.Count];
              int i = 0;
              while(i < boundFaceInds.Count)
              {
                boundaryFaceInds[i] = boundFaceInds[i];
                i++;
              }
              // Each recorded face gets one flag byte, starting at 0, so that SetBoundaryFaceFlags
              // can OR its bits into a clean value.
              boundaryFaceFlags = new byte[boundFaceInds.Count];
              for (int ii = 0; ii < boundFaceInds.Count; ii++)
              {
                boundaryFaceFlags[ii] = 0;
              }
            }
            if (boundGlobalFaceInds.Count > 0)
            {
              globalFaceIndices = new int[boundGlobalFaceInds.Count];
              int ii = 0;
              while (ii < boundGlobalFaceInds.Count)
              {
                globalFaceIndices[ii] = boundGlobalFaceInds[ii];
                ii++;
              }
            }
          }
          // Returns the number of faces matched to super-element faces; any exception makes it
          // return 0.
          return boundaryFaceInds == null ? 0 : boundaryFaceInds.Length;
        }
        catch (System.Exception)
        {
          return 0;
        }
      }

      public override bool IsOnBoundary
      {
        get
        {
          // True only after SetBoundaryFaceInfos has recorded at least one face.
          return boundaryFaceInds != null && boundaryFaceInds.Length > 0;
        }
      }

      public override List<MacroSolidSurface> GetBoundarySurfaces()
      {
        try
        {
          List<MacroSolidSurface> retVal = new List<MacroSolidSurface>();
          // Stored face indices are turned back into surfaces through a fresh GetFaces call, so
          // the returned objects are new on each call.
          if (boundaryFaceInds != null && boundaryFaceInds.Length > 0)
          {
            MacroMesh mmesh = parent.ParentDetail.DataMacroMesh;
            MacroSolidSurface[] mhex8Faces = GetFaces();
            foreach (int mhIndex in boundaryFaceInds)
            {
              retVal.Add(mhex8Faces[mhIndex]);
            }

          }
          return retVal;
        }
        catch
        {
          return new List<MacroSolidSurface>();
        }
      }

      public override List<Poly3> GetBoundaryFacePolys()
      {
        try
        {
          List<Poly3> retVal = new List<Poly3>();
          if (boundaryFaceInds != null && boundaryFaceInds.Length > 0)
          {
            MacroMesh mmesh = parent.ParentDetail.DataMacroMesh;
            MacroSolidSurface[] mhex8Faces = GetFaces();
            foreach (int mhIndex in boundaryFaceInds)
            {
              retVal.Add(mmesh.GetPolyFromMacroFace(mhex8Faces[mhIndex]));
            }

          }
          return retVal;
        }
        catch
        {
          return new List<Poly3>();
        }
      }

      public override Solid GetVisuSolid(ref Vector3 center)
      {
        MacroMesh mmesh = parent.ParentDetail.DataMacroMesh;

        MacroSolidSurface[] faces = GetFaces();
        // The visual solid is built from all six faces, whether or not they are boundary faces.
        Solid solid1 = CreateVisuSolid(mmesh,faces, ref center);
        return solid1;
      }

      /// <summary>
      /// Ausgabestring des FE-Elements im PSI-input-File
      /// </summary>
      /// <param name="iEle">laufende Nummer aller Elemente</param>
      /// <param name="iMaterial">Materialnummer</param>
      /// <returns>Ausgabestring</returns>
      public override string GetFileStringTyp1(long iEle, long iMaterial)
      {
        // Node indices are written 1-based, followed by one flag for each face in GetFaces order,
        // 0 to 5.
        return string.Format(A.CLL.L(26667),
          iEle, iMaterial,
          nodes[0] + 1, nodes[1] + 1, nodes[2] + 1, nodes[3] + 1,
          nodes[4] + 1, nodes[5] + 1, nodes[6] + 1, nodes[7] + 1,
          GetFaceFlag(0), GetFaceFlag(1), GetFaceFlag(2), GetFaceFlag(3), GetFaceFlag(4), GetFaceFlag(5)
          );
      }

      public override void SetBoundaryFaceFlags()
      {
        try
        {
          // This reads boundaryFaceFlags in parallel with boundaryFaceInds, so
          // SetBoundaryFaceInfos must have run first. Exceptions are swallowed, and any flags
          // already set stay as they are.
          if (boundaryFaceInds != null && boundaryFaceInds.Length > 0)
          {
            MacroMesh mmesh = parent.ParentDetail.DataMacroMesh;
            MacroSolidSurface[] mSurfaces = GetFaces();
            for (int i = 0; i < boundaryFaceInds.Length; i++)
            {
              // Every recorded face gets the super-boundary bit (2).
              boundaryFaceFlags[i] = (byte)(boundaryFaceFlags[i] | MacroSolidSurface.FLAG_BOUNDARY_SUPER);
              MacroSolidSurface mHex8Sf = mSurfaces[boundaryFaceInds[i]];
              bool isOutsideEdge = true;
              int numMeshEdgeNodes = 0;
              int numCornerOnBoundary = 0;
              int numEdgeNodesOnBoundary = 0;
              // A node that is a corner is not also counted as an edge node, so each node adds at
              // most one to the corner/edge total.
              foreach (int nodeIndDereferenced in mHex8Sf.indexList)
              {
                MeshNode mNode = mmesh.coords[nodeIndDereferenced];
                if (mNode.IsNeigbourToSuperEle)
                {
                  numMeshEdgeNodes++;
                }
                if (mNode.IsOnCorner)
                {
                  numCornerOnBoundary++;
                }
                else if (mNode.IsOnEdge)
                {
                  numEdgeNodesOnBoundary++;
                }
              }
              // With fewer than four nodes next to the super element, the face counts as outside.
              // With four or more, it counts as outside only if every node is a corner or edge
              // node and the face midpoint lies on no other super element's tmpFaces. For example,
              // four neighbour nodes made up of two corners and two edge nodes lead on to the
              // midpoint search.
              if (numMeshEdgeNodes >= 4)
              {
                isOutsideEdge = false;
                if (numCornerOnBoundary + numEdgeNodesOnBoundary >= mHex8Sf.indexList.Length)
                {
                  isOutsideEdge = true;
                  Vector3 firstQ = (mmesh.coords[mHex8Sf.indexList[0]].coord + mmesh.coords[mHex8Sf.indexList[2]].coord) * 0.5;
                  foreach (MeshSuperElement msEle in parent.ParentDetail.mesh3D._meshRefList)
                  {
                    // The element's own super element is skipped, because its faces would always
                    // contain the midpoint.
                    if (!msEle.SuperEleRef.Equals(parent))
                    {
                      if (IsPointOnPolyEx(firstQ, msEle.tmpFaces, 8.999999999999999e-05) != null)
                      {
                        isOutsideEdge = false;
                        break;
                      }
                    }
                  }
                }
              }
              // The outside bit (1) is ORed in beside the super bit, so a face with both bits has
              // flag value 3.
              if (isOutsideEdge)
                boundaryFaceFlags[i] = (byte)(boundaryFaceFlags[i] | MacroSolidSurface.FLAG_BOUNDARY_OUTSIDE);
            }
          }
        }
        catch
        {
        }
      }

      internal override List<MacroSolidClippedSurface> BeClipped(MacroMesh mmesh, Plane plane)
      {
        // Elements that are not on the positive side of the plane give null. Otherwise the results
        // of clipping each tetrahedron are concatenated, and tetrahedra that return null add
        // nothing.
        if (!IsOnPositiveSide(mmesh, plane))
          return null;
        List<MacroSolidClippedSurface> retVal = new List<MacroSolidClippedSurface>();
        List<MacroFemEle> mtetraList = CutUpToTetraeder();
        // The foreach cast requires every split element to be a MacroTetraeder; any other type
        // throws InvalidCastException.
        foreach (MacroTetraeder mTetrae in mtetraList)
        {
          List<MacroSolidClippedSurface> lsc = mTetrae.BeClipped(mmesh, plane);
          if (lsc != null)
            retVal.AddRange(lsc);
        }
        return retVal;
      }

    }
}
