/*
 * Mirrors an NcTree into a Windows Forms TreeView. FillTreeView first rebuilds the held tree
 * through BuildUsingOnlyMainBoughs; Fill(NcTree) then clears the view and adds the top-level
 * nodes, and the recursive Fill(NcNode, TreeNode) walks each node's clients depth first. F_AddNode
 * turns each client into a labelled TreeNode that carries the model object in Tag. It hangs layer,
 * boolean operation and solid children under it, and F_AddAttributs adds the parameter and
 * movement groups. The view and tree come from the constructor, and withRootNode, withParameter
 * and withMovements steer what is emitted.
 */
namespace Brivelin.CyNcStruct
{
	using System;
	using System.Windows.Forms;
	using Brivelin.CyMath;
	using Brivelin.PrilaZo;


	public class NcTreeView
	{
		private TreeView      f_treeView;
		private NcTree        f_tree ;
		private bool          f_withMachineNumber = false;
		private bool          f_withAttributs = false;
		private bool          f_withRootNode  = false;
		private bool          f_withParameter = true;
		private bool          f_withMovements = true;
		private bool          f_withSolids    = true;
		private bool          f_withJoints    = true;
		private bool          f_withLayerNumber = true;


		#region Constructer
		public NcTreeView(TreeView treeView, NcTree tree)
		{	
			f_treeView = treeView;
			f_tree = tree;
		
		}
		#endregion Constructer

		#region Properties

			// TreeView

		internal TreeView  View
		{
			get
			{ return f_treeView; }
			set
			{ f_treeView = value; }
		}
			
			// show parameters

		public bool withParameter
		{
			get
			{ return f_withParameter; }
			set
			{ f_withParameter = value; }
		}
				
			// show movements

		public bool withMovements
		{
			get
			{ return f_withMovements; }
			set
			{ f_withMovements = value; }
		}
		
			// display attributs

		public bool withAttributs
		{
			get
			{ return f_withAttributs; }
			set
			{ f_withAttributs = value; }
		}

			// display solids

		public bool withSolids
		{
			get
			{ return f_withSolids; }
			set
			{ f_withSolids = value; }
		}

			// display real machine tool

		public bool withMachineNumber
		{
			get
			{ return f_withMachineNumber; }
			set
			{ f_withMachineNumber = value; }
		}

			// display layer number

		public bool withLayerNumber
		{
			get
			{ return f_withLayerNumber; }
			set
			{ f_withLayerNumber = value; }
		}

			// display joints

		public bool withJoints
		{
			get
			{ return f_withJoints; }
			set
			{ f_withJoints = value; }
		}

			// display root node

		public bool withRootNode
		{
			get
			{ return f_withRootNode; }
			set
			{ f_withRootNode = value; }
		}

		#endregion Props

		#region Filler

		private void Fill(NcTree tree)
		{
			TreeNode _tnRoot;
					
			// Clearing first makes every fill replace the whole view instead of appending to it.
			f_treeView.Nodes.Clear();
			
			// In root mode only the root's name is added at top level, with its clients below it;
			// the early return also skips the parent-tree branch.
			if(f_withRootNode)
			{
				System.Console.WriteLine("Gui-comp0030: Display Rootnode :" + tree.Root.Name);
				_tnRoot  = new TreeNode(tree.Root.Name);
				int _iAddRes = f_treeView.Nodes.Add(_tnRoot);				

				Fill(tree.Root, _tnRoot);

				return;
			}

			NcNode _opRoot;
			
			// When this tree hangs under a parent tree, a plain "Joints" label and the parent
			// root's name are added as two top-level siblings ahead of the main tree. The parent
			// root's clients go under the second node, not under "Joints".
			if(tree.ParentTree != null)	
			{
				TreeNode _tnZAxis = new TreeNode("Joints");
				int _iAddRes1 = f_treeView.Nodes.Add(_tnZAxis);

				TreeNode _tnZJoint = new TreeNode(tree.ParentTree.Root.Name);
				int _iAddRes2 = f_treeView.Nodes.Add(_tnZJoint);
				
				Fill(tree.ParentTree.Root, _tnZJoint);
			}


			// main
			_opRoot = tree.Root;

			// The root gets a name-only node because it does not pass through F_AddNode, so Id,
			// layer, parameters and solids show only for its clients.
			if(_opRoot != null)
			{
				TreeNode _tn = new TreeNode(_opRoot.Name);
				int _iAddRes = f_treeView.Nodes.Add(_tn);
				Fill(_opRoot, _tn);
			}
		}
		
		/// <summary>
		/// Clients are visited in index order, and each subtree is filled before the next sibling.
		/// Null clients are skipped together with their subtrees.
		/// </summary>
		private void Fill(NcNode node, TreeNode treeNode)
		{
			int _clientCount = node.ClientCount;

			for(int _i= 0; _i < _clientCount ; _i++)
			{
				NcNode _opClient = node.GetClient(_i);
				if(_opClient != null)
				{
					// F_AddNode logs and returns null when it throws; the subtree is then skipped.
					TreeNode _tn = F_AddNode(_opClient, treeNode);
					if(_tn != null)
						Fill(_opClient, _tn);
				}
			}
		}
			
		/// <summary>
		/// Adds a "Parameters" group and a "Movements" group under tnBase, each only when its flag
		/// is on and its collection is not empty; any exception ends the method quietly and keeps
		/// the nodes already added.
		/// </summary>
		private void F_AddAttributs(NcBaseObj basObj, ref TreeNode tnBase)
		{
			try
			{
				if(f_withParameter)
				{					
					if(basObj.Parameter.Count > 0)
					{
						TreeNode _tnParameters     = new TreeNode("Parameters");
						tnBase.Nodes.Add(_tnParameters);
							
						foreach (NcPara _para in basObj.Parameter)
						{
							// Each line reads "name:cVal -> dVal", showing both parts of the
							// value.
							string _sText = _para.mName + ":" + _para.mVal.cVal + " -> " + _para.mVal.dVal;
							_tnParameters.Nodes.Add(new TreeNode(_sText));
						}
					}
				}
					
				if(f_withMovements)
				{
					if(basObj.Movements.Count > 0)
					{
						TreeNode _tnMovements = new TreeNode("Movements");
						tnBase.Nodes.Add(_tnMovements);
						
						foreach (NcMovementBase _di in basObj.Movements)
						{
							// Typ 1 and 3 print X, Y and Z as stored, Typ 2 prints them in
							// degrees, and any other Typ adds nothing.
							int _kind = _di.Typ;
							if(_kind == 1) // Line
							{
								_tnMovements.Nodes.Add(new TreeNode("MoveTo X: " + _di.cValX + " -> " + _di.dValX));
								_tnMovements.Nodes.Add(new TreeNode("MoveTo Y: " + _di.cValY + " -> " + _di.dValY));
								_tnMovements.Nodes.Add(new TreeNode("MoveTo Z: " + _di.cValZ + " -> " + _di.dValZ));
							}
							else if(_kind == 2) // Rotate
							{
								// The stored rotation values are converted from radians, so a
								// dValZ of π/2 is shown as 90; cVal is printed unchanged.
								Vector3 _v = new Vector3(_di.dValX, _di.dValY, _di.dValZ) * 180.0 / Math.PI;

								_tnMovements.Nodes.Add(new TreeNode("RotateTo X: " + _di.cValX + " -> " + _v.x));
								_tnMovements.Nodes.Add(new TreeNode("RotateTo Y: " + _di.cValY + " -> " + _v.y));
								_tnMovements.Nodes.Add(new TreeNode("RotateTo Z: " + _di.cValZ + " -> " + _v.z));
							}
							else if(_kind == 3) // Move by
							{
								_tnMovements.Nodes.Add(new TreeNode("MoveBy X: " + _di.cValX + " -> " + _di.dValX));
								_tnMovements.Nodes.Add(new TreeNode("MoveBy Y: " + _di.cValY + " -> " + _di.dValY));
								_tnMovements.Nodes.Add(new TreeNode("MoveBy Z: " + _di.cValZ + " -> " + _di.dValZ));
							}
						}
					}
				}
			}
			catch{}
		}

		private TreeNode F_AddNode(NcNode treeNode, TreeNode tn)
		{
			try
			{
				TreeNode _tn = new TreeNode(treeNode.Name + " -> Id: " + treeNode.Id);
				// Tag keeps the NcNode so that code holding the TreeNode can get back to the model
				// object.
				_tn.Tag = treeNode;
				tn.Nodes.Add(_tn);
				
				// The layer line appears only when GetRefPageTyp(false) is not eNULL, and it
				// prints that value's text.
				if(treeNode.GetRefPageTyp(false) != eRefPageTyp.eNULL)
				{
					TreeNode _tnLayer = new TreeNode("LayerNr: " + treeNode.GetRefPageTyp(false));
					_tn.Nodes.Add(_tnLayer);
				}

				TreeNode _tnBool = new TreeNode("Boolean Operation: " + treeNode.BooleanOperation);
				_tn.Nodes.Add(_tnBool);

				F_AddAttributs(treeNode,ref _tn);
				

				// The children therefore come in the order layer, boolean operation, Parameters,
				// Movements, Solids, and the client nodes added later by Fill follow them. Each
				// non-null solid gets its own tagged node with its boolean operation and
				// attributes.
				if(treeNode.SolidCount > 0)
				{
					TreeNode _tnSolids = new TreeNode("Solids");
					_tn.Nodes.Add(_tnSolids);
					
					for(int _i = 0; _i < treeNode.SolidCount; _i++)
					{
						NcBaseSolid _arg = treeNode.GetSolid(_i);
						if(_arg != null)
						{
							TreeNode _tnSol  = new TreeNode(_arg.Name + " -> Id: " + _arg.Id);
							_tnSol.Tag       = _arg;
							_tnSolids.Nodes.Add(_tnSol);
							
							// The boolean-operation label is added as a child of the solid node.
							TreeNode _tnBoolS = new TreeNode("Boolean Operation: " + _arg.BooleanOperation);
							_tnSol.Nodes.Add(_tnBoolS);
							F_AddAttributs(_arg,ref _tnSol);
						}
					}
				}
				return _tn;
			}
			catch(Exception _ex)
			{
				Brivelin.PrilaZo.Logging.Log(this,"Tree-comp0031: Filling treeview", _ex.Message, Brivelin.PrilaZo.LoggingType.Error);
				return null;
			}
		}


		/// <summary>
		/// Returns false after logging when the rebuild or the top-level fill throws. The result of
		/// BuildUsingOnlyMainBoughs is not checked. Errors inside F_AddNode are caught there and
		/// never reach this catch.
		/// </summary>
		public bool FillTreeView()
		{
			try
			{
				bool _bRes = f_tree.BuildUsingOnlyMainBoughs(null);
				Fill(f_tree);
				return true;
			}
			catch(Exception _ex)
			{
				Brivelin.PrilaZo.Logging.Log(this,"Tree-comp0031: Filling treeview", _ex.Message, Brivelin.PrilaZo.LoggingType.Error);
				return false;
			}
		}
		#endregion Filler
	}
}
