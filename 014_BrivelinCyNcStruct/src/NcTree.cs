/*
 * Builds NcNode trees and turns them into solids. CreateSolids either computes the tree directly
 * or, in turbo mode, builds a temporary redundant tree in which equivalent nodes share one node
 * through CrossReference, computes the solids, then unlinks and disposes that tree. SetCurrentNode
 * stores a global matrix and its inverse, which the FindPoint overloads pass to CalcEndPoints to
 * express a placement relative to the current node. A static placing filter holds one
 * NcNodeFilterSingle per type id, tagged with an NcGenLevelElement. The static template factories
 * each build a fresh NcTree holding one node with its parameters and one solid.
 */
namespace Brivelin.CyNcStruct
{
	using System;
	using Brivelin.PrilaZo;
	using Brivelin.CyMath;
	using Brivelin.CySolid;
	using Brivelin.CyNcStruct.Solids;

	/// <summary>
	/// Holds one eNcGenLevelType; GenLevelListAdd stores it as the Tag of a placing filter entry.
	/// </summary>
	public class NcGenLevelElement
	{
		public eNcGenLevelType genType;
		public NcGenLevelElement(eNcGenLevelType type) { genType = type; }
	}

#region NcTree implementation
	 /// ========================================================
	 /// NcTree implementation.
	 /// <sumary>
	 ///		A NcTree contains NcNodes.
	 ///
	 ///		Performs operations like creating Solids and 
	 ///		computing matrices.
	 /// </sumary>
	 public partial class NcTree : NcBaseTree
	 {
		// Filters
		internal static NcNodeFilterCollection mPlacingFilter = null;

		// Runtime States
		protected NcBaseNode mCurrentNode;
		/// <summary>
		/// Global matrix of mCurrentNode; set by SetCurrentNode only when placement is not relative
		/// to the parent, and null otherwise.
		/// </summary>
		protected Matrix34 mCurrentMatrix;
		/// <summary>
		/// Inverse of mCurrentMatrix; the FindPoint overloads pass it as the first matrix to
		/// CalcEndPoints.
		/// </summary>
		protected Matrix34 mCurrentMatrixInv;
		/// <summary>
		/// Set in BuildRedundantClone and disposed and reset to null at the end of the same call.
		/// </summary>
		protected NcBaseTree mRedundantTree;
		/// <summary>
		/// True means placement relative to the parent; in that mode FindPoint(ref, ref) returns
		/// false and leaves its arguments unchanged.
		/// </summary>
		protected bool mPlacingLocal = true;


		// Methods -------------------------------------------
 		public NcTree()
		{
			// Every new tree starts with the root parameter %GNEIGUNG = 10. The null expression
			// string makes NcParaValue store no expression, so ComputeValues leaves the 10 as it
			// is.
			this.Root.Parameter.Add(new NcPara("%GNEIGUNG", 10, null));
		}

		static NcTree()
		{}

		/// <summary>
		/// Scans the redundant root's clients in order and returns the first node equivalent within
		/// 0.0001. It returns null when currNode is already linked through CrossReference, or when
		/// an exception is thrown.
		/// </summary>
		protected NcNode FindRedundantNode(NcNode currNode)
		{
			try
			{
				// if we prepared the tree already (bad style)
				if (currNode.CrossReference!=null)
				{ return null; }
				// precision
				double prec = 0.0001;
				foreach(NcNode n in mRedundantTree.Root.Clients)
				{
					if (n.IsEquivalentTo(currNode,prec,false))
					{ return n; }
				}
				return null;
			}
			catch { return null; }
		}

		/// <summary>
		/// Links currNode to an equivalent node of the redundant tree if one exists and appends
		/// currNode to that node's mRedundancyParentList. Otherwise it inserts currNode through
		/// InsertBough and starts a new parent list on the returned node. Returns false only if
		/// currNode is already linked or an exception is thrown.
		/// </summary>
		protected bool AddRedundantNodeToRedundantTree(NcNode currNode)
		{
			try
			{
				// if we prepared the tree already (bad style)
				if (currNode.CrossReference!=null)
				{ return false; }

				NcNode newNode;
				NcNode refNode = FindRedundantNode(currNode);
				if (refNode!=null)
				{ 
					currNode.CrossReference = refNode;
					refNode.mRedundancyParentList.Add(currNode);
				}
				else
				{
					newNode = mRedundantTree.Root.InsertBough(currNode);
					if (newNode!=null)
					{
						currNode.CrossReference = newNode;
						// the following tricks allow you to find out who is/are his parent(s) (entry)
						newNode.mRedundancyParentList = new NcBaseObjCollection();
						newNode.mRedundancyParentList.Add(currNode);
						// -------

						newNode.Movements.Clear();
						newNode.ComputePosAndRot();
					}
				}
				return true;
			}
			catch { return false; }
		}

		internal NcBaseTree pRedundantTree { get { return mRedundantTree; } }

		/// <summary>
		/// Multiplies second * first, or clones second when first is null, and takes the image of
		/// the origin as e0. After the translation is removed, e1.z and e1.y come from the image of
		/// the x axis; e1.x comes from the y axis once those two rotations are undone. Example: if
		/// x maps to (0,1,0), then dlength=1, e1.y=atan2(0,1)=0 and e1.z=-atan2(1,0)=-π/2. If both
		/// matrices are null, both outputs are zero vectors and the method returns true.
		/// </summary>
		internal static bool CalcEndPoints(Matrix34 first,Matrix34 second,out Vector3 e0,out Vector3 e1)
		{
			Matrix34 ohneTrans = null;
			
			if (first!=null)
			{ ohneTrans = second * first; }
			else if (second!=null)
			{ ohneTrans = (Matrix34)second.Clone(); }
			else
			{ 
				e0 = new Vector3();
				e1 = new Vector3();
				return true; 
			}
			
			e1 = new Vector3();
			e0 = ohneTrans.MultPoint(new Vector3(0.0,0.0,0.0));
			
			Matrix34 tmpMatrix = Matrix34.Translation(-e0.x,-e0.y,-e0.z);
			
			ohneTrans = ohneTrans * tmpMatrix;
			Vector3 p1 = ohneTrans.MultPoint(new Vector3(1.0,0.0,0.0));
			Vector3 p2 = ohneTrans.MultPoint(new Vector3(0.0,1.0,0.0));
			
			double dlength = Util.Sqrt(p1.x*p1.x+p1.y*p1.y);
			// Here the x axis maps almost straight onto z, so e1.z stays 0 and e1.y=atan2(p1.z,0)
			// is ±π/2. If p1.z is also near 0, the x axis has collapsed and false is returned.
			if (dlength < 1e-10)
			{
				// rotate around Y 
				if (Util.Abs(p1.z) < 1e-10)
				{ return false; }
				e1.y = Util.Atan2(p1.z,0.0);
				
				tmpMatrix = Matrix34.RotationY(Util.Cos(-e1.y),Util.Sin(-e1.y));
				p2 = tmpMatrix.MultPoint(p2);
				e1.x = - Util.Atan2(p2.z,p2.y);
				
				return true;
			}
			
			e1.y = Util.Atan2(p1.z,dlength);
			e1.z = -Util.Atan2(p1.y,p1.x);
			
			tmpMatrix = Matrix34.RotationZ(Util.Cos(-e1.z),Util.Sin(-e1.z));
			
			ohneTrans = ohneTrans * tmpMatrix;
			tmpMatrix = Matrix34.RotationY(Util.Cos(-e1.y),Util.Sin(-e1.y));
			
			ohneTrans = ohneTrans * tmpMatrix;
			p2 = ohneTrans.MultPoint(new Vector3(0.0,1.0,0.0));
			
			// When the y axis image has almost no y or z part, e1.x stays 0 instead of taking
			// atan2 of two near-zero values.
			if (Util.Abs(p2.z) > 1e-8 || Util.Abs(p2.y) > 1e-8)
			{ e1.x = - Util.Atan2(p2.z,p2.y); }
			
			return true; 
		}
		
		/// <summary>
		/// Performs the same decomposition for one matrix. It reads the translation straight from
		/// m.Origin and uses a tighter 1e-12 threshold for the degenerate case.
		/// </summary>
		internal static bool CalcEndPoints(Matrix34 m,out Vector3 e0,out Vector3 e1)
		{
			// Origin is in fact just the last column of the Matrix34

      e0 = m.Origin;
			e1 = new Vector3();

			Matrix34 transform = Matrix34.Translation(-e0.x,-e0.y,-e0.z);
      Matrix34 ohneTrans = m * transform;
			
      Vector3 p1 = ohneTrans.MultPoint(new Vector3(1.0,0.0,0.0));
			Vector3 p2 = ohneTrans.MultPoint(new Vector3(0.0,1.0,0.0));
			
			double dlength = Util.Sqrt(p1.x*p1.x+p1.y*p1.y);
			if (dlength < 1e-12)
			{
				if (Util.Abs(p1.z) < 1e-12)
					return false;
				e1.y = Util.Atan2(p1.z,0.0);
				
				transform = Matrix34.RotationY(Util.Cos(-e1.y),Util.Sin(-e1.y));
				p2 = transform.MultPoint(p2);
				e1.x = - Util.Atan2(p2.z,p2.y);
				
				return true;
			}
			
			e1.y = Util.Atan2(p1.z,dlength);
			e1.z = -Util.Atan2(p1.y,p1.x);
			
			transform = Matrix34.RotationZ(Util.Cos(-e1.z),Util.Sin(-e1.z));
			
			ohneTrans *= transform;
			transform = Matrix34.RotationY(Util.Cos(-e1.y),Util.Sin(-e1.y));
			
			ohneTrans*= transform;
			p2 = ohneTrans.MultPoint(new Vector3(0.0,1.0,0.0));
			
			if (Util.Abs(p2.z) > 1e-8 || Util.Abs(p2.y) > 1e-8)
			{ e1.x = - Util.Atan2(p2.z,p2.y); }
			
			return true; 
		}

		/// <summary>
		/// With SetCurrentNode in global mode, inMatrix is expressed relative to the current node.
		/// With a null inverse, CalcEndPoints uses a clone of inMatrix alone. Returns true whenever
		/// no exception is thrown, whatever CalcEndPoints reports.
		/// </summary>
		internal bool FindPoint(Matrix34 inMatrix, ref Vector3 outRelativePos,
			ref Vector3 relativeOri)
		{
			try
			{
				bool found = CalcEndPoints(mCurrentMatrixInv,inMatrix,
					out outRelativePos,out relativeOri);
				return true;
			}
			catch { return false; }
		}

      /// <summary>
      /// DMU #17560
      /// </summary>
	  internal bool FindPoint(ref Vector3 sPoint, ref Vector3 sDirection)
		{
			// Rotations about X, then Y, then Z are multiplied in, each skipped when its angle is
			// below 1e-8, followed by the translation. The result is converted through the inverse
			// current matrix, and the relative point and angles are written back into the ref
			// arguments.
			if (!mPlacingLocal)
			{
				Matrix34 tMat1 = new Matrix34();
				if (Util.Abs(sDirection.x) > 1e-8)
				{
					tMat1 *= Matrix34.RotationX(Util.Cos(sDirection.x),Util.Sin(sDirection.x));
				}
				if (Util.Abs(sDirection.y) > 1e-8)
				{
					tMat1 *= Matrix34.RotationY(Util.Cos(sDirection.y),Util.Sin(sDirection.y));
				}
				if (Util.Abs(sDirection.z) > 1e-8)
				{
					tMat1 *= Matrix34.RotationZ(Util.Cos(sDirection.z),Util.Sin(sDirection.z));
				}
				tMat1 *= Matrix34.Translation(sPoint.x,sPoint.y,sPoint.z);
					
				Vector3 relativeOri = new Vector3();
				bool found = CalcEndPoints(mCurrentMatrixInv, tMat1,
					out sPoint,out relativeOri);
				sDirection = new Vector3(relativeOri);
				return true;
			}
			return false;
		}

      /// DMU #17150
      internal bool BuildUsingOnlyMainBoughs(NcNode startNode)
      {
        // A null start means the whole tree; only movements and parameters are computed, no
        // solids.
        if (startNode==null)
        { startNode = this.Root; }
        return ComputeMovementsAndParameter(startNode);
      }

      /// DMU #17150
      internal bool BuildRedundantClone(NcNode startNode)
      {
        try
        {
          if (startNode==null)
          { startNode = this.Root; }
				
          if (ComputeMovementsAndParameter(startNode)==false)
          { return false; }
				
          // The order is: compute movements, collect nodes of typ 10000 to 11000, copy the tree,
          // link each node, compute the redundant tree, then build the solids of startNode.
          mRedundantTree = null;
          // create filter
          NcNodeFilterCollection filterList = new NcNodeFilterCollection();
          filterList.Add(new NcNodeFilterPair(10000,11000));
          
          // check for redundancy
          NcBaseObjCollection nodes = new NcBaseObjCollection();
          if (FindNodes(startNode,filterList,ref nodes))
          {
            // copy tree
            mRedundantTree = new NcBaseTree(this);
            
            // add node to new clone tree
            foreach(NcNode n in nodes)
            {
              bool r = AddRedundantNodeToRedundantTree(n);
            }
          }
          // rebuild redundant tree
          bool r1 = mRedundantTree.ComputeTree(null);
          
          startNode.InitAllSolidObjects();
          // The CrossReference links are still set while solids are computed; they are cleared
          // only afterwards.
          bool retVal = startNode.ComputeSolidObjs();
          
          // remove cross ids => no back ups
          foreach(NcNode n in nodes)
          { n.CrossReference = null; }
          
          // back to normal
          mRedundantTree.Dispose();
          mRedundantTree = null;
          
          return retVal;
        }
        catch { return false; }
      }

		/// <summary>
		/// If the mode and node are unchanged, it returns at once. The global mode computes the
		/// full path matrix and its inverse; the relative mode clears both. If an exception is
		/// thrown, the node and both matrices are reset to null, but mPlacingLocal keeps its new
		/// value.
		/// </summary>
		internal bool SetCurrentNode(NcBaseNode pNode,bool bRelativeToParent)
		{
			try
			{
				// Optimisation
				if (mPlacingLocal==bRelativeToParent)
				{
					if (pNode.Equals(mCurrentNode))
					{ return true; }
				}
				mPlacingLocal = bRelativeToParent;
				mCurrentNode = pNode;
				
				if (!bRelativeToParent)
				{
					// takes the whole path matrix into account 
					mCurrentMatrix = pNode.ComputeGlobalMatrix();
					mCurrentMatrixInv = Matrix34.Invert(mCurrentMatrix);
				}
				else
				{
					mCurrentMatrix = null;
					mCurrentMatrixInv = null;
				}
				return true;
			}
			catch
			{
				mCurrentNode = null;
				mCurrentMatrix = null;
				mCurrentMatrixInv = null;
				return false;
			}
		}

		/// <summary>
		/// mPlacingFilter is static, so clearing it affects every NcTree.
		/// </summary>
		public static void GenLevelListClear()
		{
			mPlacingFilter = null;
		}

		public static void GenLevelListAdd(int ncTypID, NcGenLevelElement ncEle)
		{
			// The first call only creates the list. Later calls test the type id against the
			// existing filters with a throwaway NcBaseNode; adding typ 20 twice keeps the first
			// entry and its Tag.
			if (mPlacingFilter==null)
			{ mPlacingFilter = new NcNodeFilterCollection(); }
			else
			{
				// avoid duplicates
				NcBaseNode iEle = new NcBaseNode((NcBaseNode)null);
				iEle.Typ=ncTypID;
				// typ already exists in list
				if (mPlacingFilter.IsIn(iEle))
				{ return; }
			}
			NcNodeFilterSingle pFilter = new NcNodeFilterSingle(ncTypID);
			pFilter.Tag = ncEle;
			int i = mPlacingFilter.Add(pFilter);
		}
		
		/// <summary>
		/// The solids of the whole tree (from its root).
		/// </summary>
		public SolidObjCollection CreateSolids()
		{
			return CreateSolids(null);
		}

		// null if failed
		// returns SolidObjCollection containing all SolidObjs from root
		public SolidObjCollection CreateSolids(NcNode root)
		{
			// Turbo mode is the default, so this goes through BuildRedundantClone.
			return CreateSolids(root,true);
		}

		// null if failed
		// returns SolidObjCollection containing all SolidObjs from root
		public SolidObjCollection CreateSolids(NcNode root,bool turbo)
		{
			try
			{
				// A null root means the whole tree.
				if (root==null)
				{ root = this.Root; }

				bool bResult = false;
				if (turbo)
				{ bResult = BuildRedundantClone(root); }
				else
				{ bResult = ComputeTree(root); }
				
				if (bResult)
				{
					NcBaseObjCollection Out = new NcBaseObjCollection();

					// A null filter passes to FindNodes. Nodes without a SolidObject are skipped.
					// Null is returned if building or collecting fails; exceptions are logged with
					// their stack trace.
					if (FindNodes(root,null,ref Out))
					{
						SolidObjCollection outEle = new SolidObjCollection();

						foreach(NcNode node in Out)
						{
							if (node.SolidObject != null)
							{
								outEle.Add(node.SolidObject);
							}
						}

						return outEle;
					}            
				}
				return null;
			}
			catch (Exception e)
			{ 
				Brivelin.PrilaZo.Logging.Log(this,e.StackTrace,Brivelin.PrilaZo.LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Create Solids for Easy-Cutting by Verge/Kante
		/// with different height and/or diameter.
		/// </summary>
		public static NcNode CreateTemplateVergeTile(
			string name,int leftOrRight,double width,double height,
			double thickness,int materialID)
		{
			try
			{	
				// Each template gets its own new NcTree. The solid refers to the parameters by
				// name without the % prefix, while "%SATZ" keeps it.
				NcTree newTree = new NcTree();
				NcNode xRM = new NcNode(newTree.Root);
				xRM.Name = name;
				xRM.MaterialID = materialID;
				// taken from stylesheet xml2cynoconstlib.s 
				NcPara newPara = xRM.Parameter.Set(new NcPara("%SATZ", 0.0, null));
				xRM.Parameter.Set(new NcPara("%BREITEAUSSEN", width, null));
				newPara= xRM.Parameter.Set(new NcPara("%HOEHEAUSSEN", height, null));
				newPara= xRM.Parameter.Set(new NcPara("%DICKE", thickness, null));

				Solid_L sVRR = new Solid_L(xRM, "VERGE_KUPFER1x1",
					"BREITEAUSSEN", "HOEHEAUSSEN", "DICKE", "%SATZ", "", "");
				sVRR.MaterialID = materialID;
				int id = sVRR.Movements.AddTranslation("0.0", "BREITEAUSSEN", "DICKE*(KOMPLANIERUNG<0)*(KOMPLANIERUNG/100)");
				int solID1 = xRM.Solids.Add(sVRR);

				// #19167
				int movID = xRM.Movements.AddRotationGRAD("VERGE_KUPFER2x2", "", "");
				// The offset uses the numeric thickness directly rather than the %DICKE parameter.
				int movIdent = xRM.Movements.Add(new NcMovementTranslation(new Vector3(0.0, thickness, thickness)));
                bool result = ((NcBaseObj)xRM).ComputeParameterAndMovements();

				// Only eLeft gives the left verge type; any other value of leftOrRight gives the
				// right one.
				if (leftOrRight == (int)Brivelin.CySolid.eLeftOrRight.eLeft)
				{ xRM.Typ = (int)eNodeTyp.eTemplateVergeLeft; }
				else
				{ xRM.Typ = (int)eNodeTyp.eTemplateVergeRight; }

				newTree.Root.Clients.Add(xRM);
				return xRM;
			}
			catch (Exception e)
			{ 
				Brivelin.PrilaZo.Logging.Log(null,e.StackTrace,Brivelin.PrilaZo.LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Create Solids for Easy-Cutting by Ridge
		/// with different height and/or diameter.
		/// </summary>
		public static NcNode CreateTemplateRidgeTile(
			string name,double diameter,int materialID)
		{
			try
			{
				NcTree newTree = new NcTree();
				NcNode xRM = new NcNode(newTree.Root);
				xRM.Name = name;
				xRM.Typ = (int)eNodeTyp.eTemplateRidge;
				xRM.MaterialID = materialID;

				// taken from stylesheet xml2cynoconstlib.s 
				NcPara newPara = xRM.Parameter.Set(new NcPara("%SATZ", 0.0, null));
				// The diameter is used for both the outer width and the outer height of the
				// cylinder.
				newPara = xRM.Parameter.Set(new NcPara("%BREITEAUSSEN", diameter, null));
				xRM.Parameter.Set(new NcPara("%HOEHEAUSSEN", diameter, null));

                SolidCylinder sCR = new SolidCylinder(xRM, "FIRST", "BREITEAUSSEN", "HOEHEAUSSEN", "", "");                
				sCR.MaterialID = materialID;                
				sCR.Movements.AddTranslation("0.0", "", "");

				xRM.Solids.Add(sCR);
				((NcBaseObj)xRM).ComputeParameterAndMovements();
				int id = newTree.Root.Clients.Add(xRM);
				return xRM;
			}
			catch (Exception e)
			{ 
				Brivelin.PrilaZo.Logging.Log(null,e.StackTrace,Brivelin.PrilaZo.LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Create a freestream solid (for e.g. cutting etc.)
		/// </summary>
		public static NcNode CreateTemplateCySolid(
			string name, Brivelin.CySolid.Solid theSolid)
		{
			try
			{
				// A null solid gives null. Only a clone of theSolid is attached; no type or
				// material is set, and no parameters are computed.
				if (theSolid == null) 
				{ 
					return null; 
				}

				NcTree newTree = new NcTree();
				NcNode xRM = new NcNode(newTree.Root);
				xRM.Name = name;

				SolidFix sC = new SolidFix(xRM, "FIRST", theSolid.Clone() as Brivelin.CySolid.Solid);
				xRM.Solids.Add(sC);

				int id = newTree.Root.Clients.Add(xRM);
				return xRM;
			}
			catch (Exception e)
			{ 
				Brivelin.PrilaZo.Logging.Log(null,e.StackTrace,Brivelin.PrilaZo.LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Create Solids for Easy-Cutting by Raingutter
		/// with different diameters.
		/// </summary>
		public static NcNode CreateTemplateRaingutter(
			string name, double diameter, double thickness, int materialID)
		{
			try
			{
				NcTree newTree = new NcTree();
				NcNode xRM = new NcNode(newTree.Root);
				xRM.Name = name;
				xRM.Typ = (int)eNodeTyp.eTemplateRaingutter;
				xRM.MaterialID = materialID;
				
				// taken from stylesheet xml2cynoconstlib.s 
				xRM.Parameter.Set(new NcPara("%SATZ", 0.0, null));
				NcPara newPara = xRM.Parameter.Set(new NcPara("%BREITEAUSSEN", diameter, null));
				// The height is half the diameter; for example, diameter 100 gives height 50.
				newPara = xRM.Parameter.Set(new NcPara("%HOEHEAUSSEN", 0.5 * diameter, null));
				newPara = xRM.Parameter.Set(new NcPara("%DICKE", thickness, null));

				SolidArcGutter sRR = new SolidArcGutter(xRM, "FIRST", "BREITEAUSSEN", 
					"HOEHEAUSSEN", "%SATZ", "", ""); 
				sRR.MaterialID = materialID;
				int id = sRR.Movements.AddTranslation("0.0", "", "");

				// Parameters and movements are computed here before the solid is added to
				// xRM.Solids, the reverse of the ridge template.
				bool xRMResult = ((NcBaseObj)xRM).ComputeParameterAndMovements();
                                
				int solID1 = xRM.Solids.Add(sRR);

				int id2 = newTree.Root.Clients.Add(xRM);
				return xRM;
			}
			catch (Exception e)
			{ 
				Brivelin.PrilaZo.Logging.Log(null,e.StackTrace,Brivelin.PrilaZo.LoggingType.Error);
				return null;
			}
		}
	 }
 #endregion NcTree implementation

}
