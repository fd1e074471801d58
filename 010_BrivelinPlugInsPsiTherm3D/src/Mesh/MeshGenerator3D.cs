/*
 * Builds a 3D macro mesh from the solids of a detail's super elements, and saves it to or loads it
 * from text files. createMesh builds each child's solid geometry and checks for overlapping
 * solids. createFiniteMesh then gathers every solid corner coordinate into the shared grid
 * indexer, divides the grid lines and creates finite parts. createMacroElementMesh turns those
 * parts into indexed macro elements, sets boundary face data, optionally splits elements along
 * shared planes, and drops tiny elements. Progress goes to the MeshProto worker; a cancel sets
 * DoWorkArgs.Cancel and throws an exception whose message createMesh recognises. The file loader
 * reads the conductivity file first, because element rows refer to super elements by 1-based
 * position in it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;

using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using DortaRo.Elements;
using DraraLio.Fem3DHeat;
using SewElement = Brivelin.PlugIns.PsiTherm3D.Refinement.ElementRefinement;
using SewEdge = Brivelin.PlugIns.PsiTherm3D.Refinement.EdgeSplit;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
	// Info for Mesh creator. Is instantiated at mesh-generation start

	public class MeshGenerator3D
	{
		#region EVENTS

		/// <summary>
		/// Raised through FireOnCalculate; optimizeAdaptiveTopology raises it once before and once
		/// after refining.
		/// </summary>
		public event OnMeshCalculateEventHandler OnMeshCalculate;

		public delegate void OnMeshCalculateEventHandler(Mesh3DEventArgs args);

		#endregion

		#region CONSTANTS

		/// <summary>
		/// Minimum absolute overlap volume for checkSolidCollisions to treat two solids as
		/// colliding.
		/// </summary>
		public const double MESH3D_EPS = 1e-8;
		public const double MESH3D_NEIGHBOUR_EPS = 1e-7;
		/// <summary>
		/// Tolerance for point-on-segment and point-to-plane tests in isInnerEdgePoint and
		/// isEdgeBorderSharedWithSuperElement.
		/// </summary>
		public const double MESH3D_EDGEABOUT_EPS = 1e-5;
		public const double MESH3D_LAYER_EPS = 0.001;
		/// <summary>
		/// removeDegeneratedElements drops any element whose absolute volume is below this, e.g. a
		/// sliver of 1e-10 is removed while 2e-10 stays.
		/// </summary>
		public const double MESH3D_MIN_VOLUME = 1.25e-10;
		/// <summary>
		/// Padding added on every side in the box tests of isInBox and isInnerEdgePoint; with a box
		/// min x of 1.0, a point at x 0.9995 still counts as inside because 0.9995 is not below
		/// 0.999.
		/// </summary>
		public const double MESH3D_FACEPOINT_IN_BOX = 0.001;
		/// <summary>
		/// Per-axis tolerance of isSameCoord, so two points match when every coordinate differs by
		/// at most 0.00005.
		/// </summary>
		public const double MESH3D_TEST_SAME_COORD = 0.00005;
		public const double MESH3D_BOUNDARY_TO_PLANE = 8.999999999999999e-05;

		#endregion

		#region MEMBERS

		/// <summary>
		/// Holds one MeshSuperElement per solid of every super element, in super-element order;
		/// createFiniteMesh fills it, and each entry is also added to its super element's
		/// MeshRefList.
		/// </summary>
		internal List<MeshSuperElement> _meshRefList = new List<MeshSuperElement>();

		private PsiDetail3DElement _detail;
		/// <summary>
		/// createFiniteMesh replaces this default with the detail's maximum element size, clamped
		/// to at least 0.001; a quarter of it is passed to the MacroMesh constructor.
		/// </summary>
		private double _maxMeshFineness = 0.05;
		/// <summary>
		/// Replaced in createFiniteMesh by the border element size, also clamped to at least 0.001,
		/// and passed with the fineness to CalculateDivisions.
		/// </summary>
		private double _maxMeshBorderFineness = 0.05;
		/// <summary>
		/// Collects the x, y and z grid lines from all solid corner points; its ZLines seed the
		/// NodeIndexer that numbers every macro mesh node.
		/// </summary>
		private GridIndexer _indexer = new GridIndexer();
		/// <summary>
		/// Its Cancel flag is set to true just before the cancel exception is thrown, so the
		/// background worker reports a cancelled run.
		/// </summary>
		private DoWorkEventArgs _doWorkArgs;
		/// <summary>
		/// Set at the start of createFiniteMesh and used at its end to report the elapsed time.
		/// </summary>
		private static long _startTicks;

		#endregion

		#region PROPERTIES

		public PsiDetail3DElement ParentDetail
		{
			get { return (_detail); }
		}

		internal GridIndexer RefIndexer
		{
			get { return (_indexer); }
		}

		internal DoWorkEventArgs DoWorkArgs
		{
			get { return (this._doWorkArgs); }
		}

		#endregion

		#region CONSTRUCTION AND RESET

		/// <summary>
		/// Only stores the detail and the worker arguments; no mesh work happens until createMesh
		/// is called.
		/// </summary>
		public MeshGenerator3D(PsiDetail3DElement parentDetail, DoWorkEventArgs e)
		{
			_detail = parentDetail;
			_doWorkArgs = e;
		}

		/// <summary>
		/// Releases all mesh data so a later run starts from nothing: grid lines, the per-solid
		/// references, and the macro lists, finite solids and boundary lists of every child.
		/// createMesh calls it when the user cancels.
		/// </summary>
		internal void Reset()
		{
			if (_indexer != null)
			{
				_indexer.Clear();
			}
			if (_meshRefList != null)
			{
				_meshRefList.Clear();
			}

			if (_detail != null)
			{
				// Release all mesh data of this detail
				foreach (AECElement element in _detail.Children)
				{
					ISuperElement3D superEl = element as ISuperElement3D;
					if (superEl != null)
					{
						if (superEl.MeshRefList != null)
						{
							superEl.MeshRefList.Clear();
							// Lists are set to null, not just emptied, so createMacroElementMesh
							// and readLamdas must create new ones before use.
							superEl.MeshRefList = null;
						}
						if (superEl.MeshMacroEleList != null)
						{
							superEl.MeshMacroEleList.Clear();
							superEl.MeshMacroEleList = null;
						}
						if (superEl.MeshFiniteMacroSolids != null)
						{
							foreach (Solid solid in superEl.MeshFiniteMacroSolids)
							{
								// Each finite solid is cleared on its own before the list is
								// dropped, releasing its geometry as well as the reference.
								solid.Clear();
							}
							superEl.MeshFiniteMacroSolids.Clear();
							superEl.MeshFiniteMacroSolids = null;
						}
					}

					IPsiTherm3DCalculationElement boundaryElement = element as IPsiTherm3DCalculationElement;
					if (boundaryElement != null && boundaryElement.MeshBoundaryList != null)
					{
						boundaryElement.MeshBoundaryList.Clear();
						boundaryElement.MeshBoundaryList = null;
					}
				}
				// Undoes the assignment made at the start of createMesh.
				_detail.mesh3D = null;
			}
			// Throw trash to garbage collection
			GC.Collect();
			// Waiting for finalizers between two collections lets the second collection reclaim
			// objects that were only freed once their finalizers ran.
			GC.WaitForPendingFinalizers();
			GC.Collect();
		}

		#endregion

		#region EVENT METHODS 

		public void FireOnCalculate(Mesh3DEventArgs args)
		{
			// Copying the delegate to a local means a handler that unsubscribes between the null
			// check and the call cannot cause a null reference.
			OnMeshCalculateEventHandler handler = OnMeshCalculate;
			if (handler != null)
			{
				handler(args);
			}
		}

		public void FireOnCalculate(string description, object data)
		{
			OnMeshCalculateEventHandler handler = OnMeshCalculate;
			if (handler != null)
			{
				// Wraps the description and data in new event args, with this generator as the
				// sender.
				handler(new Mesh3DEventArgs(description, this, data));
			}
		}

		#endregion

		#region MESH STUFF

		private void solidToViewList(Solid solid)
		{
			// Without a progress control the solid is simply not shown; the mesh is still built.
			if (_detail.MeshProto == null)
			{
				return;
			}

			_detail.MeshProto.AddToSuperElementBuffer(solid);
		}

		private void startUpMeshCalcView()
		{
			if (_detail.MeshProto != null)
			{
				// Sets up the progress view, then posts the start message with a percentage of 0,
				// as every report in this class does; the payload carries the information.
				_detail.MeshProto.InitView(30, 50);
				_detail.MeshProto.Worker.ReportProgress(
					0, new Mesh3DEventArgs(MESH3DC.ResString[27001], this, null));
			}
		}

		internal void paintMeshSuperElementsNames(string text)
		{
			// Progress reports need a MeshProto; without one these helpers do nothing, so meshing
			// runs silently.
			if (_detail.MeshProto != null)
			{
				_detail.MeshProto.Worker.ReportProgress(
					0, new Mesh3DEventArgs(MESH3DC.ResString[27040], this, text));
			}
		}

		internal void paintMeshSuperElementsNames(string text, string list)
		{
			if (_detail.MeshProto != null)
			{
				// The payload is the resolved resource string for list, not the raw key.
				string str = ResourceHelper.GetString(list);
				_detail.MeshProto.Worker.ReportProgress(
					0, new Mesh3DEventArgs(MESH3DC.ResString[27040], this, str));
			}
		}

		internal void paintMeshSuperElementsNames(string text, string list, string num)
		{
			if (_detail.MeshProto != null)
			{
				// num is appended after the resolved string; callers pass a separator followed by
				// a count or a material name.
				string str = ResourceHelper.GetString(list) + num;
				_detail.MeshProto.Worker.ReportProgress(
					0, new Mesh3DEventArgs(MESH3DC.ResString[27040], this, str));
			}
		}

		internal void reportCalculateStatus()
		{
			// Posts a status-only report with no payload, used after each group of name messages
			// to refresh the view.
			if (_detail.MeshProto != null)
			{
				_detail.MeshProto.Worker.ReportProgress(
					0, new Mesh3DEventArgs(MESH3DC.ResString[27055], this, null));
			}
		}

		/// <summary>
		/// Creates the macro elements of all mesh super elements and prepares the macro mesh
		/// </summary>
		private bool createMacroElementMesh(bool useVariableElementSimeOnDetail)
		{
			// Banner messages come in threes: a separator line, a titled line, and the separator
			// again.
			paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
			paintMeshSuperElementsNames(MESH3DC.ResString[27159], MESH3DC.ResString[22750]);
			paintMeshSuperElementsNames(MESH3DC.ResString[27088]);

			// One NodeIndexer serves all super elements, so a point shared by two solids gets one
			// node index and neighbouring elements share their nodes.
			NodeIndexer indexer = new NodeIndexer(RefIndexer.ZLines);

			// These counters are passed by reference through every brick and tetraeder call, so
			// numbering continues across super elements instead of restarting.
			int globalLastIndex = 0, globalLastTetraederIndex = 0, globalLastTriaIndex = 0;

			// Cube corner coordinates of first order tetraeder
			Vector3 inner0 = new Vector3();
			// inner0 and inner1 are reused for every brick; they are passed to GetBrickCorners,
			// and their x and y values are then read as the brick's corners.
			Vector3 inner1 = new Vector3();

			int meshSeCount = 0;
			foreach (MeshSuperElement elementRef in _meshRefList)
			{
				// The counter grows once per super element, not per part, so for every 20th super
				// element the cancel check runs for each of its parts.
				meshSeCount++;
				paintMeshSuperElementsNames(MESH3DC.ResString[27230], MESH3DC.ResString[22978],
					MESH3DC.ResString[1] + elementRef.SuperEleRef.SuperProps.Material.Name);
				reportCalculateStatus();

				ISuperElement3D sEle = elementRef.SuperEleRef;
				// Create instance of macro element list for all Sewing- and Neighbour elements
				sEle.MeshMacroEleList = new BaseList<MacroBaseEle>();
				sEle.MeshFiniteMacroSolids = new BaseList<Solid>();

				// Create macro elements for each super element
				foreach (MeshSuperElementItem sub in elementRef.PartList)
				{
					if ((meshSeCount % 20) == 0)
					{
						if (_detail.MeshProto.Worker.CancellationPending)
						{
							this._doWorkArgs.Cancel = true;
							// This message is the cancel marker: createMesh compares the caught
							// message with it to tell a user cancel from a real failure.
							throw new Exception(MESH3DC.ResString[27255]);
						}
					}

					// Add finite solid to macro solid structure
					if (sub.FEMMacroSolid != null)
					{
						sEle.MeshFiniteMacroSolids.Add(sub.FEMMacroSolid);
					}

					// Parts without SubTetraeder are built as eight-node cuboids. The rest become
					// a MacroSolid, and the lowest index involved is written back into
					// globalLastTriaIndex.
					if (sub.SubTetraeder == null)
					{
						/// QUADER
						createMacroElementWithBrickPrimitive(
							indexer, ref globalLastIndex, ref globalLastTetraederIndex, ref globalLastTriaIndex,
							inner0, inner1,
							sEle, sub, elementRef);
					}
					else
					{
						/// TETRAEDER
						sealSingeUsingFinite(indexer, ref globalLastTriaIndex, elementRef, sEle, sub);
						// The tetraeder geometry is no longer needed once its faces are indexed,
						// so it is freed right away.
						sub.SubTetraeder.Clear();
					}
				}
				elementRef.PartList.Clear();
				// PartList is set to null after use, so running this method again needs
				// CreateFiniteSolidElements to rebuild the parts first.
				elementRef.PartList = null;
			}

			// For example, a fineness of 0.05 gives the MacroMesh constructor 0.0125. The mesh is
			// stored on the detail, and targetMesh below is this same object.
			MacroMesh dataMesh = new MacroMesh(_maxMeshFineness / 4.0);
			ParentDetail.DataMacroMesh = dataMesh;

			paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
			paintMeshSuperElementsNames(MESH3DC.ResString[27288], MESH3DC.ResString[23185]);
			paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
			reportCalculateStatus();
			// Moves every node collected by the NodeIndexer into the mesh coordinate list; later
			// code addresses nodes by their position in it.
			indexer.CopyNodesTo(dataMesh.coords);
			paintMeshSuperElementsNames(MESH3DC.ResString[27359], MESH3DC.ResString[23373],
				MESH3DC.ResString[1] + dataMesh.coords.Count.ToString());

			reportCalculateStatus();
			MacroMesh targetMesh = ParentDetail.DataMacroMesh;

			bool calcWith8NodeElements = ParentDetail.DetailProps.CalcWith8NodeElements;
			bool useFixing = true;

			if (useFixing == true)
			{
				paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
				paintMeshSuperElementsNames(MESH3DC.ResString[27404], MESH3DC.ResString[23390]);
				paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
				reportCalculateStatus();

				// For each node set index
				for (int i = 0; i < targetMesh.coords.Count; i++)
				{
					// Each node's global and lowest index are both set to its list position. seal
					// keeps this rule when it appends nodes with index coords.Count.
					targetMesh.coords[i].Inds = new IndexNode(i, i);
				}

				int singEElementMacroEleCount = 0, singEElementMacroTetraederCount = 0;
				foreach (MeshSuperElement seleRef in _meshRefList)
				{
					paintMeshSuperElementsNames(MESH3DC.ResString[27230], MESH3DC.ResString[22978],
						MESH3DC.ResString[1] + seleRef.SuperEleRef.SuperProps.Material.Name);
					reportCalculateStatus();
					// In 8-node mode Fixing updates both the element and tetraeder counters;
					// otherwise AnalyzeElements runs and only the macro element count is added.
					if (calcWith8NodeElements == true)
					{
						seleRef.Fixing(ref singEElementMacroEleCount, ref singEElementMacroTetraederCount);
					}
					else
					{
						seleRef.AnalyzeElements();
						singEElementMacroEleCount +=
							seleRef.SuperEleRef.MeshMacroEleList.Count;
					}
					long mem1 = GC.GetTotalMemory(true);
					// A full collection after each super element keeps peak memory down during the
					// heavy fixing pass.
					GC.Collect();
					GC.WaitForPendingFinalizers();
					GC.Collect();
					long mem2 = GC.GetTotalMemory(true);
				}

				paintMeshSuperElementsNames(MESH3DC.ResString[27475],
					MESH3DC.ResString[23407], MESH3DC.ResString[1] + singEElementMacroEleCount.ToString());
				paintMeshSuperElementsNames(MESH3DC.ResString[27526],
					MESH3DC.ResString[23424], MESH3DC.ResString[1] + singEElementMacroTetraederCount.ToString());

				reportCalculateStatus();
			}

			paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
			paintMeshSuperElementsNames(MESH3DC.ResString[27577], MESH3DC.ResString[23443]);
			paintMeshSeperationLineEnd();

			// setup boundary planes set structure and boundary arrays
			meshSeCount = 0;
			int totalFaceCountx = 0;
			foreach (MeshSuperElement seleRef in _meshRefList)
			{
				// Cached face polygons of each solid; SetBoundaryFaceInfos, markNeighbourNodes and
				// isEdgeBorderSharedWithSuperElement read them, so they must be set before
				// boundary setup.
				seleRef.tmpFaces = seleRef.SolidRef.FacesPolys();
			}

			// Gives every macro element its boundary face data and totals the faces; the same call
			// runs again whenever later steps replace elements.
			setupBoundaryObjectInfo(ref meshSeCount, ref totalFaceCountx);

			paintMeshSuperElementsNames(MESH3DC.ResString[27648], MESH3DC.ResString[23460],
				MESH3DC.ResString[1] + totalFaceCountx.ToString());
			reportCalculateStatus();

			// Sew planes are prepared only in 8-node mode when any solid has an inclined face;
			// createFiniteMesh passes that finding in as useVariableElementSimeOnDetail.
			if (ParentDetail.DetailProps.CalcWith8NodeElements && useVariableElementSimeOnDetail)
			{
				int pointOnPlaneCount = 0;
				List<MeshNode> prepareForSewing = new List<MeshNode>();
				foreach (MeshSuperElement elementRef in _meshRefList)
				{
					ISuperElement3D checkWithEle = elementRef.SuperEleRef;
					paintMeshSuperElementsNames(MESH3DC.ResString[27701], MESH3DC.ResString[22805]);
					paintMeshSuperElementsNames(MESH3DC.ResString[27230], MESH3DC.ResString[22978],
						MESH3DC.ResString[1] + elementRef.SuperEleRef.SuperProps.Material.Name);
					reportCalculateStatus();
					// prepareSewPlane returns the number of new tetraeders; a non-zero total means
					// prisms were replaced.
					pointOnPlaneCount += prepareSewPlane(ref meshSeCount, targetMesh,
						prepareForSewing, elementRef, checkWithEle);
				}
				if (pointOnPlaneCount > 0)
				{
					// Turns on sewing in the detail's properties, so the seal block below also
					// runs in this pass; the boundary data is rebuilt for the replaced elements.
					ParentDetail.DetailProps.CalcSewElements = true;
					setupBoundaryObjectInfo(ref meshSeCount, ref totalFaceCountx);
				}
			}

			// Runs two passes over all super elements: first seal splits elements crossed by
			// neighbours' border edges, then sealSingeEle splits tetraeders that have hanging
			// plane nodes on their edges. Both passes share newOnPlaneNodes.
			if (ParentDetail.DetailProps.CalcSewElements && useFixing)
			{
				paintMeshSuperElementsNames(MESH3DC.ResString[27814]);
				paintMeshSuperElementsNames(MESH3DC.ResString[27887], MESH3DC.ResString[23477]);
				paintMeshSuperElementsNames(MESH3DC.ResString[27814]);
				reportCalculateStatus();
				reportCalculateStatus();

				int divisionCount = 0;
				List<MeshNode> newOnPlaneNodes = new List<MeshNode>();
				foreach (MeshSuperElement elementRef in _meshRefList)
				{
					ISuperElement3D sol = elementRef.SuperEleRef;
					paintMeshSuperElementsNames(MESH3DC.ResString[27960], MESH3DC.ResString[22767]);
					paintMeshSuperElementsNames(MESH3DC.ResString[28049], MESH3DC.ResString[22978],
						MESH3DC.ResString[1] + elementRef.SuperEleRef.SuperProps.Material.Name);
					reportCalculateStatus();
					divisionCount += seal(ref meshSeCount, targetMesh, newOnPlaneNodes, elementRef, sol);
				}
				foreach (MeshSuperElement elementRef in _meshRefList)
				{
					ISuperElement3D sol = elementRef.SuperEleRef;
					paintMeshSuperElementsNames(MESH3DC.ResString[28082], MESH3DC.ResString[22786]);
					paintMeshSuperElementsNames(MESH3DC.ResString[27230], MESH3DC.ResString[22978],
						MESH3DC.ResString[1] + elementRef.SuperEleRef.SuperProps.Material.Name);
					reportCalculateStatus();
					divisionCount += sealSingeEle(ref meshSeCount, targetMesh, newOnPlaneNodes, elementRef, sol);
				}
				if (divisionCount > 0)
				{
					// Boundary data is rebuilt only when some element was divided, since unchanged
					// elements keep valid face data.
					setupBoundaryObjectInfo(ref meshSeCount, ref totalFaceCountx);
				}
			}

			// Called only when adaptive topology is turned on
			if (ParentDetail.DetailProps.CalcAdaptiveTopologyOptimization)
			{
				optimizeAdaptiveTopology();
			}

			// Runs last, so elements collapsed by fixing or sewing are dropped before the mesh is
			// used.
			bool removed = removeDegeneratedElements(targetMesh);

			return (true);
		}

		private void paintMeshSeperationLineEnd()
		{
			// Closes a banner group with a separator and a status refresh.
			paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
			reportCalculateStatus();
		}

		/// <summary>
		/// Clear superelement memory heavy findBoundary index buffer
		/// </summary>
		private void cleanupSuperElements()
		{
			// For each super element, sums the volumes of its solids and builds an index only for
			// those with a total of at least 20.
			foreach (ISuperElement3D tmp in getAllMeshSuperElements())
			{
				double volume = 0;

				foreach (Solid tmpSol in tmp.Solids)
				{
					volume += tmpSol.Volume();
				}

				// For example, three solids of volume 5 total 15 and are skipped.
				if (volume < 20)
				{
					continue;
				}

				Indexer ind = new Indexer(this);

				ind.Calculate(tmp);
				// Checks the index against 8.0 once it has been calculated.
				bool result = ind.CheckIndex(8.0);
			}
		}

		/// <summary>
		/// Refines the mesh around the large super elements
		/// </summary>
		private bool optimizeAdaptiveTopology()
		{
			// Splits the super elements into large and small by total solid volume and builds the
			// optimizer index from the large ones. It then refines around the bottom centre of the
			// small ones' bounding box, with a radius set by the distance between the two bounding
			// boxes.
			try
			{
				FireOnCalculate(MESH3DC.ResString[28612], null);
				Indexer optimizer = new Indexer(this);
				double indicatorVolume = _detail.DetailProps.CalcIndicatorVariableElementSize;
				List<ISuperElement3D> superElements = getAllMeshSuperElements();
				BBox3 largeBox = new BBox3();
				BBox3 smallBox = new BBox3();

				foreach (ISuperElement3D sEle in superElements)
				{
					double volume = 0;
					foreach (Solid solid in sEle.Solids)
					{
						volume += solid.Volume();
					}
					// Large means the summed volume reaches the detail's indicator volume;
					// equality counts as large.
					bool isLarge = volume >= indicatorVolume;

					try
					{
						foreach (Solid solid in sEle.Solids)
						{
							// Errors while building a face bounding box are ignored, so such a
							// solid adds nothing to either box.
							BBox3 box = solid.FacesPolys().GetBBox();
							if (isLarge)
							{
								largeBox.AddBounds(box);
							}
							else
							{
								smallBox.AddBounds(box);
							}
						}
					}
					catch
					{
					}

					if (isLarge)
					{
						optimizer.Calculate(sEle);
					}
				}

				Vector3 largeCenter = largeBox.GetCenter();
				Vector3 smallCenter = smallBox.GetCenter();
				// Both centres are moved down to their box's lowest z, so the distance is measured
				// at floor level.
				largeCenter.z = largeBox.min.z;
				smallCenter.z = smallBox.min.z;
				double distance = largeCenter.GetDistanceTo(smallCenter);
				// For example, centres at (0,0,0) and (4,3,0) are 5 apart, so the refinement
				// radius around the small centre is 1.25.
				optimizer.Refine(smallCenter, distance / 4.0);

				FireOnCalculate(MESH3DC.ResString[28643], null);
				return (true);
			}
			catch (Exception ex)
			{
				// Any failure is logged with its stack trace and reported as false instead of
				// stopping the mesh run.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return (false);
			}
		}

		/// <summary>
		/// Sets the boundary face infos and flags of all macro elements
		/// </summary>
		private void setupBoundaryObjectInfo(ref int progressCount, ref int totalFaceCount)
		{
			// The first pass gives every element its boundary face data and adds up the face
			// counts. The second pass sets flags only on MacroFemEle elements, after the data of
			// all elements is in place.
			foreach (MeshSuperElement seleRef in _meshRefList)
			{
				paintMeshSuperElementsNames(MESH3DC.ResString[28680], MESH3DC.ResString[22864]);
				paintMeshSuperElementsNames(MESH3DC.ResString[27230], MESH3DC.ResString[22978],
					MESH3DC.ResString[1] + seleRef.SuperEleRef.SuperProps.Material.Name);
				reportCalculateStatus();

				foreach (MacroBaseEle ele in seleRef.SuperEleRef.MeshMacroEleList)
				{
					// The caller's counter keeps growing across calls, so the every-20th-element
					// cancel check follows the overall progress.
					progressCount++;
					if ((progressCount % 20) == 0)
					{
						if (_detail.MeshProto.Worker.CancellationPending)
						{
							this._doWorkArgs.Cancel = true;
							throw new Exception(MESH3DC.ResString[27255]);
						}
					}
					// Each element matches its faces against the cached polygons of its own solid.
					int faceCount = ele.SetBoundaryFaceInfos(seleRef.tmpFaces);
					totalFaceCount += faceCount;
				}
			}

			foreach (MeshSuperElement seleRef in _meshRefList)
			{
				foreach (MacroBaseEle ele in seleRef.SuperEleRef.MeshMacroEleList)
				{
					MacroFemEle femEle = ele as MacroFemEle;
					if (femEle != null)
					{
						femEle.SetBoundaryFaceFlags();
					}
				}
			}
		}

		/// <summary>
		/// Replaces the sewing elements by their divided tetraeders
		/// </summary>
		private int divideTetraederElements(MacroMesh theMesh, MeshSuperElement sele, List<SewElement> sewElements)
		{
			// Each sew element is cut into tetrahedra. When the cut gives any result, the original
			// element is removed and only tetrahedra that pass Validate are added. Elements whose
			// cut gives null or nothing stay as they are. The divided lists must hold only
			// MacroTetraeder, because the foreach casts each item.
			if (sewElements.Count > 0)
			{
				paintMeshSuperElementsNames(MESH3DC.ResString[28741] + sewElements.Count.ToString() +
					ResourceHelper.GetString(MESH3DC.ResString[22883]));
				reportCalculateStatus();

				List<MacroFemEle> newElements = new List<MacroFemEle>();
				foreach (SewElement sew in sewElements)
				{
					List<MacroFemEle> divided = sew.CutToTetrahedra();
					if (divided != null && divided.Count > 0)
					{
						sele.SuperEleRef.MeshMacroEleList.Remove(sew.Element);
						foreach (MacroTetraeder tetra in divided)
						{
							if (tetra.Validate())
							{
								sele.SuperEleRef.MeshMacroEleList.Add(tetra);
								newElements.Add(tetra);
							}
						}
					}
				}

				// The new tetraeders' nodes are marked and their boundary data refreshed before
				// the count is reported.
				markNeighbourNodes(theMesh, sele, newElements);

				int count = newElements.Count;
				paintMeshSuperElementsNames(MESH3DC.ResString[28756] + count.ToString() +
					ResourceHelper.GetString(MESH3DC.ResString[22902]));
				reportCalculateStatus();
				return (count);
			}
			return (0);
		}

		/// <summary>
		/// Replaces the sewing elements by the elements they are divided into
		/// </summary>
		private int divideSewElements(MacroMesh theMesh, MeshSuperElement sele, List<SewElement> sewElements)
		{
			// Like divideTetraederElements, but it uses Refine. Only prisms are removed; any other
			// refined element stays and, if valid, is counted and marked again. For example, a
			// tetraeder refined into three valid tetraeders returns 4.
			if (sewElements.Count > 0)
			{
				paintMeshSuperElementsNames(MESH3DC.ResString[28741] + sewElements.Count.ToString() +
					ResourceHelper.GetString(MESH3DC.ResString[22883]));
				reportCalculateStatus();

				List<MacroFemEle> newElements = new List<MacroFemEle>();
				foreach (SewElement sew in sewElements)
				{
					List<MacroFemEle> divided = sew.Refine();
					if (divided != null && divided.Count > 0)
					{
						if (sew.Element is MacroPrism8)
						{
							sele.SuperEleRef.MeshMacroEleList.Remove(sew.Element);
						}
						else if (sew.Element.Validate())
						{
							newElements.Add(sew.Element);
						}

						foreach (MacroTetraeder tetra in divided)
						{
							if (tetra.Validate())
							{
								sele.SuperEleRef.MeshMacroEleList.Add(tetra);
								newElements.Add(tetra);
							}
						}
					}
				}

				markNeighbourNodes(theMesh, sele, newElements);

				int count = newElements.Count;
				paintMeshSuperElementsNames(MESH3DC.ResString[28756] + count.ToString() +
					ResourceHelper.GetString(MESH3DC.ResString[22902]));
				reportCalculateStatus();
				return (count);
			}
			return (0);
		}

		/// <summary>
		/// Sets bit 4 in the type of every node of the new elements that belongs to another mesh
		/// super element. Then it rebuilds each element's boundary face data against sele's cached
		/// faces.
		/// </summary>
		private static void markNeighbourNodes(MacroMesh theMesh, MeshSuperElement sele, List<MacroFemEle> newElements)
		{
			foreach (MacroFemEle ele in newElements)
			{
				foreach (MacroSolidSurface face in ele.GetFaces())
				{
					foreach (int index in face.indexList)
					{
						MeshNode node = theMesh.coords[index];
						// The AnyFlagsSet test makes the OR happen only when bit 4 is still clear,
						// so nodes already marked stay unchanged.
						if (!node.parentObject.Equals(sele) && !FlagSet.AnyFlagsSet((int)node.type, 4))
						{
							node.type |= 4;
						}
					}
				}
				int faceCount = ele.SetBoundaryFaceInfos(sele.tmpFaces);
				ele.SetBoundaryFaceFlags();
			}
		}

		/// <summary>
		/// Inclusive box test widened by MESH3D_FACEPOINT_IN_BOX on every side; points on the
		/// padded border count as inside.
		/// </summary>
		private static bool isInBox(Vector3 point, BBox3 box)
		{
			return (!(point.x < box.min.x - MESH3D_FACEPOINT_IN_BOX) &&
				!(point.y < box.min.y - MESH3D_FACEPOINT_IN_BOX) &&
				!(point.z < box.min.z - MESH3D_FACEPOINT_IN_BOX) &&
				!(point.x > box.max.x + MESH3D_FACEPOINT_IN_BOX) &&
				!(point.y > box.max.y + MESH3D_FACEPOINT_IN_BOX) &&
				!(point.z > box.max.z + MESH3D_FACEPOINT_IN_BOX));
		}

		/// <summary>
		/// Scans every mesh node and keeps those on a plane inside the padded box; the cost grows
		/// with the total node count.
		/// </summary>
		private static List<MeshNode> getPlaneNodesInBox(MacroMesh theMesh, BBox3 box)
		{
			List<MeshNode> planeNodes = new List<MeshNode>();
			foreach (MeshNode node in theMesh.coords)
			{
				if (node.IsOnPlane && isInBox(node.coord, box))
				{
					planeNodes.Add(node);
				}
			}
			return (planeNodes);
		}

		/// <summary>
		/// Edge and corner nodes both count as border nodes.
		/// </summary>
		private static bool isBorderNode(MeshNode node)
		{
			return (node.IsOnEdge || node.IsOnCorner);
		}

		/// <summary>
		/// Collects the border edges of the other super elements touching the given solid box
		/// </summary>
		private List<BorderEdge> collectBorderEdges(MacroMesh theMesh, MeshSuperElement sele, bool onlyTetraeders)
		{
			// Takes edges from every other mesh super element, optionally only from tetraeders,
			// and skips degenerated elements. An edge is kept when both its nodes are border nodes
			// and it touches sele's solid box. An edge shared by two elements is added once for
			// each of them.
			List<BorderEdge> borderEdges = new List<BorderEdge>();
			foreach (MeshSuperElement other in _meshRefList)
			{
				if (other.Equals(sele))
				{
					continue;
				}
				foreach (MacroFemEle ele in other.SuperEleRef.MeshMacroEleList)
				{
					if (onlyTetraeders && !(ele is MacroTetraeder))
					{
						continue;
					}
					if (ele.IsDegenerated(theMesh))
					{
						continue;
					}
					foreach (MacroSolidEdge edge in ele.GetEdges())
					{
						if (!isBorderNode(theMesh.coords[edge.n1]))
						{
							continue;
						}
						if (!isBorderNode(theMesh.coords[edge.n2]))
						{
							continue;
						}
						if (BorderEdge.Touches(theMesh, edge.n1, edge.n2, sele.SolidBox))
						{
							borderEdges.Add(new BorderEdge(edge.n1, edge.n2, ele));
						}
					}
				}
			}
			return (borderEdges);
		}

		/// <summary>
		/// Finds the sew element for ele by reference; if there is none, it creates one and adds
		/// it, so each element has at most one sew element in the list.
		/// </summary>
		private static SewElement findOrAddSewElement(List<SewElement> sewElements, MacroFemEle ele, MeshSuperElement sele)
		{
			SewElement sew = null;
			foreach (SewElement candidate in sewElements)
			{
				if (candidate.Element == ele)
				{
					sew = candidate;
					break;
				}
			}
			if (sew == null)
			{
				sew = new SewElement(ele, sele);
				sewElements.Add(sew);
			}
			return (sew);
		}

		/// <summary>
		/// Prepares the prisms for sewing with hanging nodes of the neighbour tetraeders
		/// </summary>
		private int prepareSewPlane(ref int progressCount, MacroMesh theMesh, List<MeshNode> prepareForSewing,
			MeshSuperElement sele, ISuperElement3D checkWithEle)
		{
			// Returns 0 right away when no plane node lies near this solid, skipping the more
			// costly edge collection.
			List<MeshNode> planeNodes = getPlaneNodesInBox(theMesh, sele.SolidBox);
			if (planeNodes.Count < 1)
			{
				return (0);
			}

			// Only tetraeder edges of neighbouring mesh super elements are used here.
			List<BorderEdge> borderEdges = collectBorderEdges(theMesh, sele, true);

			BaseList<MacroBaseEle> prisms = new BaseList<MacroBaseEle>();
			foreach (MacroBaseEle ele in checkWithEle.MeshMacroEleList)
			{
				// Only non-degenerated eight-node prisms are sewing candidates in this step.
				if (ele is MacroPrism8 && !((MacroFemEle) ele).IsDegenerated(theMesh))
				{
					prisms.Add(ele);
				}
			}

			List<SewElement> sewElements = collectSewElements(prisms, ref progressCount, theMesh, sele, checkWithEle, planeNodes);

			foreach (MacroFemEle prism in prisms)
			{
				BBox3 box = prism.GetBBox(theMesh);
				foreach (BorderEdge borderEdge in borderEdges)
				{
					// A border edge is tested by its midpoint. The quick box test comes first,
					// then the test against the prism's faces.
					Vector3 center = (theMesh.coords[borderEdge.Node1].coord + theMesh.coords[borderEdge.Node2].coord) * 0.5;
					if (!isInBox(center, box))
					{
						continue;
					}

					bool inside = false;
					foreach (MacroSolidSurface face in prism.GetFaces())
					{
						if (face.IsPointInside(center, theMesh))
						{
							inside = true;
							break;
						}
					}
					if (inside)
					{
						// Such prisms become sew elements even without edge splits, so they are
						// cut as well.
						findOrAddSewElement(sewElements, prism, sele);
					}
				}
			}

			return (divideTetraederElements(theMesh, sele, sewElements));
		}

		/// <summary>
		/// Finds the elements having plane nodes inside their edges
		/// </summary>
		private List<SewElement> collectSewElements(BaseList<MacroBaseEle> elements, ref int progressCount,
			MacroMesh theMesh, MeshSuperElement sele, ISuperElement3D checkWithEle, List<MeshNode> planeNodes)
		{
			// Collects the elements whose edges have plane nodes lying strictly inside them. For
			// each such edge, it records the node's global index once in the edge's split list.
			List<SewElement> sewElements = new List<SewElement>();
			// The counter is restarted for this list: the cancel check runs every 500 elements and
			// the progress message every 5000.
			progressCount = 0;
			foreach (MacroFemEle ele in elements)
			{
				progressCount++;
				if (ele.IsDegenerated(theMesh))
				{
					continue;
				}

				BBox3 box = ele.GetBBox(theMesh);
				List<MeshNode> boxNodes = new List<MeshNode>();
				foreach (MeshNode node in planeNodes)
				{
					// Only plane nodes inside the element's padded box go on to the exact edge
					// test.
					if (isInBox(node.coord, box))
					{
						boxNodes.Add(node);
					}
				}

				if ((progressCount % 500) == 0)
				{
					if (_detail.MeshProto.Worker.CancellationPending)
					{
						this._doWorkArgs.Cancel = true;
						throw new Exception(MESH3DC.ResString[27255]);
					}
				}
				if ((progressCount % 5000) == 0)
				{
					paintMeshSuperElementsNames(MESH3DC.ResString[28767] + progressCount.ToString() +
						ResourceHelper.GetString(MESH3DC.ResString[22921]));
					reportCalculateStatus();
				}

				if (boxNodes.Count >= 1)
				{
					SewElement sew = null;
					foreach (MacroSolidEdge edge in ele.GetEdges())
					{
						MeshNode n1 = theMesh.coords[edge.n1];
						MeshNode n2 = theMesh.coords[edge.n2];
						foreach (MeshNode node in boxNodes)
						{
							if (isInnerEdgePoint(node, n1.coord, n2.coord))
							{
								// The sew element is looked up only once a split is found, so
								// elements without hanging nodes create no entry.
								if (sew == null)
								{
									sew = findOrAddSewElement(sewElements, ele, sele);
								}
								SewEdge sewEdge = sew.GetOrAddEdgeSplit(edge.n1, edge.n2);
								// The Contains check stops a node found from two sides from being
								// recorded twice on the same edge.
								if (!sewEdge.SplitNodes.Contains(node.Inds.GlobalIndex))
								{
									sewEdge.SplitNodes.Add(node.Inds.GlobalIndex);
								}
							}
						}
					}
				}
			}
			return (sewElements);
		}

		/// <summary>
		/// Divides the tetraeders having hanging plane nodes on their edges
		/// </summary>
		private int sealSingeEle(ref int progressCount, MacroMesh theMesh, List<MeshNode> newOnPlaneNodes,
			MeshSuperElement sele, ISuperElement3D checkWithEle)
		{
			// Works like prepareSewPlane, but takes only tetraeders of this super element and uses
			// divideSewElements.
			List<MeshNode> planeNodes = getPlaneNodesInBox(theMesh, sele.SolidBox);
			if (planeNodes.Count < 1)
			{
				return (0);
			}

			BaseList<MacroBaseEle> tetraeders = new BaseList<MacroBaseEle>();
			foreach (MacroBaseEle ele in checkWithEle.MeshMacroEleList)
			{
				if (ele is MacroTetraeder)
				{
					tetraeders.Add(ele);
				}
			}

			List<SewElement> sewElements = collectSewElements(tetraeders, ref progressCount, theMesh, sele, checkWithEle, planeNodes);
			return (divideSewElements(theMesh, sele, sewElements));
		}

		/// <summary>
		/// Divides the elements crossed by border edges of the neighbour super elements
		/// </summary>
		private int seal(ref int progressCount, MacroMesh theMesh, List<MeshNode> newOnPlaneNodes,
			MeshSuperElement sele, ISuperElement3D checkWithEle)
		{
			// Border edges from all element types of the other mesh super elements are used;
			// without any, nothing can cross this solid.
			List<BorderEdge> borderEdges = collectBorderEdges(theMesh, sele, false);
			if (borderEdges.Count < 1)
			{
				return (0);
			}

			List<SewElement> sewElements = new List<SewElement>();
			progressCount = 0;
			foreach (MacroFemEle ele in checkWithEle.MeshMacroEleList)
			{
				progressCount++;
				if (ele.IsDegenerated(theMesh))
				{
					continue;
				}

				BBox3 box = ele.GetBBox(theMesh);
				List<BorderEdge> boxEdges = new List<BorderEdge>();
				foreach (BorderEdge borderEdge in borderEdges)
				{
					// Only border edges whose segment meets the element's box are tested against
					// its edges.
					if (borderEdge.Intersects(theMesh, box))
					{
						boxEdges.Add(borderEdge);
					}
				}

				if ((progressCount % 500) == 0)
				{
					if (_detail.MeshProto.Worker.CancellationPending)
					{
						this._doWorkArgs.Cancel = true;
						throw new Exception(MESH3DC.ResString[27255]);
					}
				}
				if ((progressCount % 5000) == 0)
				{
					paintMeshSuperElementsNames(MESH3DC.ResString[28778] + progressCount.ToString() +
						ResourceHelper.GetString(MESH3DC.ResString[22921]));
					reportCalculateStatus();
				}

				if (boxEdges.Count < 1)
				{
					continue;
				}

				SewElement sew = null;
				foreach (MacroSolidEdge edge in ele.GetEdges())
				{
					MeshNode n1 = theMesh.coords[edge.n1];
					MeshNode n2 = theMesh.coords[edge.n2];
					// Only element edges with both ends on a plane can be split by a border edge.
					if (!(boxEdges.Count > 0 && n1.IsOnPlane && n2.IsOnPlane))
					{
						continue;
					}

					foreach (BorderEdge borderEdge in boxEdges)
					{
						Vector3 intersection = getEdgeIntersection(n1.coord, n2.coord,
							theMesh.coords[borderEdge.Node1].coord, theMesh.coords[borderEdge.Node2].coord);
						if (intersection == null)
						{
							continue;
						}

						int nodeIndex = -1;
						MeshNode newNode = null;
						foreach (MeshNode existing in newOnPlaneNodes)
						{
							// Crossings are matched against nodes made earlier, in any super
							// element, by isSameCoord, so one crossing found from both sides gets
							// a single node.
							if (isSameCoord(existing.coord, intersection))
							{
								newNode = existing;
								break;
							}
						}
						if (newNode == null)
						{
							// The new index equals the node's position in coords, keeping the rule
							// that global index and list position match.
							nodeIndex = theMesh.coords.Count;
							newNode = new MeshNode(intersection.x, intersection.y, intersection.z, 0);
							// New crossing nodes get bit 4 in their type, the same flag
							// markNeighbourNodes sets.
							newNode.type |= 4;
							newNode.Inds = new IndexNode(nodeIndex, nodeIndex);
							newNode.parentObject = sele;
							theMesh.coords.Add(newNode);
							newOnPlaneNodes.Add(newNode);
						}
						else
						{
							nodeIndex = newNode.Inds.GlobalIndex;
						}

						if (sew == null)
						{
							foreach (SewElement candidate in sewElements)
							{
								if (candidate.Element.Equals(ele))
								{
									sew = candidate;
									break;
								}
							}
							if (sew == null)
							{
								sew = new SewElement(ele, sele);
								sewElements.Add(sew);
							}
						}

						SewEdge sewEdge = sew.GetOrAddEdgeSplit(edge.n1, edge.n2);
						if (!sewEdge.SplitNodes.Contains(nodeIndex))
						{
							sewEdge.SplitNodes.Add(nodeIndex);
						}
					}
				}
			}

			return (divideSewElements(theMesh, sele, sewElements));
		}

		/// <summary>
		/// Tests whether the node lies inside the edge between start and end
		/// </summary>
		private static bool isInnerEdgePoint(MeshNode node, Vector3 start, Vector3 end)
		{
			// Quick bounding box rejection on each axis with padding comes first, before the
			// costly segment test.
			if (node.coord.x < Math.Min(start.x, end.x) - MESH3D_FACEPOINT_IN_BOX)
			{
				return (false);
			}
			if (node.coord.y < Math.Min(start.y, end.y) - MESH3D_FACEPOINT_IN_BOX)
			{
				return (false);
			}
			if (node.coord.z < Math.Min(start.z, end.z) - MESH3D_FACEPOINT_IN_BOX)
			{
				return (false);
			}
			if (node.coord.x > Math.Max(start.x, end.x) + MESH3D_FACEPOINT_IN_BOX)
			{
				return (false);
			}
			if (node.coord.y > Math.Max(start.y, end.y) + MESH3D_FACEPOINT_IN_BOX)
			{
				return (false);
			}
			if (node.coord.z > Math.Max(start.z, end.z) + MESH3D_FACEPOINT_IN_BOX)
			{
				return (false);
			}
			// A node on either end point is never inner, so vertices are not split again.
			if (!isSameCoord(start, node.coord) && !isSameCoord(end, node.coord))
			{
				if (Vector3.OnLineSegment(node.coord, start, end, MESH3D_EDGEABOUT_EPS))
				{
					double length = start.GetDistanceTo(end);
					double lambda = Vector3.GetLambdaPlumb(start, end, node.coord);
					// The lambda must lie more than 0.0001 inside both ends of the range 0 to
					// length; a node with a lambda of 0.00005 is rejected.
					if (lambda > 0.0001 && lambda < length - 0.0001)
					{
						return (true);
					}
				}
			}
			return (false);
		}

		/// <summary>
		/// Returns the inner intersection point of both edges or null
		/// </summary>
		private static Vector3 getEdgeIntersection(Vector3 a1, Vector3 a2, Vector3 b1, Vector3 b2)
		{
			// Returns the crossing point only when both parameters lie between 0.001 and 0.999.
			// For example, LambdaA 0.5 with LambdaB 0.9995 gives null, so crossings at the end of
			// either segment are ignored.
			Line3 lineA = new Line3(a1, a2);
			Line3 lineB = new Line3(b1, b2);
			IntersectionResult result = lineA.Intersection(lineB);
			if (result.IsIntersecting &&
				result.LambdaA > 0.001 && result.LambdaA < 0.999 &&
				result.LambdaB > 0.001 && result.LambdaB < 0.999)
			{
				return (result.Intersection3);
			}
			return (null);
		}

		/// <summary>
		/// Counts the macro elements of the given super elements
		/// </summary>
		/// <returns>Total macro element count</returns>
		internal long countMeshNodes(List<ISuperElement3D> superEleList)
		{
			// Lists that are null add nothing; the total is written as the header count of the
			// element file.
			long returnTotal = 0;
			foreach (ISuperElement3D sEle in superEleList)
			{
				if (sEle.MeshMacroEleList != null)
				{
					returnTotal += sEle.MeshMacroEleList.Count;
				}
			}
			return (returnTotal);
		}

		private string getFileStringPostfix(bool parabolic)
		{
			// Both the file writer and the loader build all their file names from this name by
			// replacing a resource token.
			return (_detail.GetMeshFileName(parabolic));
		}

		#region WRITE / READ CUSTOM MASH VECTOR FILES
		internal bool WriteMeshToFiles(MacroMesh theMesh, bool parabolic)
		{
			CyProgressDialog wdlg = null;
			CultureInfo oldculture = Thread.CurrentThread.CurrentCulture;

			try
			{
				// The three file names come from one postfix, so writing and reading always use
				// matching names.
				string _postfix = getFileStringPostfix(parabolic);
				string _nodeName = _postfix.Replace(MESH3DC.ResString[8724], MESH3DC.ResString[28789]);
				string _elemearName = _postfix.Replace(MESH3DC.ResString[8724], MESH3DC.ResString[28814]);
				string _lambdaName = _postfix.Replace(MESH3DC.ResString[8724], MESH3DC.ResString[28845]);

				if (File.Exists(_nodeName))
				{
					File.Delete(_nodeName);
				}

				if (File.Exists(_elemearName))
				{
					File.Delete(_nodeName);
				}

				if (File.Exists(_lambdaName))
				{
					File.Delete(_nodeName);
				}

				// Create progress dialog
				wdlg = new CyProgressDialog();
				wdlg.Text = MESH3DC.ResString[28878];
				wdlg.OverallText = MESH3DC.ResString[28917];
				wdlg.ShowBothBars = false;
				wdlg.Show(Brivelin.CyCore.Application.MDIWindow);

				List<ISuperElement3D> sECopy = getAllMeshSuperElements();

				long meshNodeTotal = countMeshNodes(sECopy);

				paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
				paintMeshSuperElementsNames(MESH3DC.ResString[27475], MESH3DC.ResString[23407],
					MESH3DC.ResString[1] + meshNodeTotal.ToString());
				reportCalculateStatus();

				paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
				paintMeshSuperElementsNames(MESH3DC.ResString[28936], MESH3DC.ResString[22940]);
				paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
				paintMeshSuperElementsNames(MESH3DC.ResString[29007], MESH3DC.ResString[22959]);
				reportCalculateStatus();
				MeshSuperElement.ClearGCMemory();

				// A fixed culture is set while writing so decimal separators do not follow the
				// user's settings; finally restores the old one.
				Thread.CurrentThread.CurrentCulture = new CultureInfo(MESH3DC.ResString[18482], false);

				using (StreamWriter sw = new StreamWriter(_nodeName))
				{
					try
					{
						if (theMesh != null)
						{
							sw.WriteLine(MESH3DC.ResString[29078]);
							sw.WriteLine(theMesh.coords.Count);
							sw.WriteLine(MESH3DC.ResString[29115]);

							wdlg.OverallText = ResourceHelper.GetString(MESH3DC.ResString[23014]);
							// Progress moves about 50 times per file; for example, 1200 nodes give
							// a step of 24 and a maximum of 50, and 100 nodes give a step of 10
							// and a maximum of 10.
							int step = Math.Max(theMesh.coords.Count / 50, 10);
							wdlg.OverallMaximum = theMesh.coords.Count / step;

							NumberFormatInfo nfi = Thread.CurrentThread.CurrentCulture.NumberFormat;
							if (!nfi.IsReadOnly)
							{
								// Eight decimals apply to any format that uses the culture's
								// default number of decimal digits; a read-only format is left
								// alone.
								nfi.NumberDecimalDigits = 8;
							}

							int index = 1;
							foreach (MeshNode node in theMesh.coords)
							{
								// Update progress dialog
								if ((index % step) == 0)
								{
									wdlg.OverallValue++;
								}
								// Each node line holds a 1-based index, x, y, z and the node type
								// byte; readNodes reads the same columns.
								string line =
									String.Format(MESH3DC.ResString[29160],
										index, node.coord.x, node.coord.y, node.coord.z, node.type);
								sw.WriteLine(line);
								index++;
							}
						}
					}
					catch
					{
						throw;
					}
					sw.Close();
				}

				MeshSuperElement.ClearGCMemory();

				paintMeshSuperElementsNames(MESH3DC.ResString[29199], MESH3DC.ResString[22995]);
				reportCalculateStatus();

				using (StreamWriter sw = new StreamWriter(_elemearName))
				{
					try
					{
						sw.WriteLine(MESH3DC.ResString[29258]);
						sw.WriteLine(meshNodeTotal);
						sw.WriteLine(MESH3DC.ResString[29301]);

						wdlg.OverallText = ResourceHelper.GetString(MESH3DC.ResString[23033]);
						int step = Math.Max((int) meshNodeTotal / 50, 10);
						wdlg.OverallMaximum = (int) meshNodeTotal / step;
						wdlg.OverallValue = 1;

						// i_rec counts elements across all super elements, while i_fileEle counts
						// every super element, as the conductivity file lists them; that second
						// number is the 1-based reference readElements resolves against the
						// conductivity list.
						long i_rec = 1;
						// i_fileEle also grows for super elements with a null list, so it stays in
						// step with positions in sECopy and in the conductivity file.
						long i_fileEle = 1;

						foreach (ISuperElement3D si in sECopy)
						{
							if (si.MeshMacroEleList != null)
							{
								foreach (MacroFemEle t in si.MeshMacroEleList)
								{
									// Update progress dialog
									if ((i_rec % step) == 0)
									{
										wdlg.OverallValue++;
									}

									// Each element writes its own line from its running number and
									// its super element's file position.
									sw.WriteLine(t.GetFileStringTyp1(i_rec, i_fileEle));
									i_rec++;
								}

								MeshSuperElement.ClearGCMemory();
							}
							i_fileEle++;
						}
					}
					catch
					{
						throw;
					}
					sw.Close();
				}

				MeshSuperElement.ClearGCMemory();
				paintMeshSuperElementsNames(MESH3DC.ResString[29340], MESH3DC.ResString[23052]);
				reportCalculateStatus();
				using (StreamWriter sw = new StreamWriter(_lambdaName))
				{
					try
					{
						sw.WriteLine(MESH3DC.ResString[29405]);
						sw.WriteLine(sECopy.Count);
						sw.WriteLine(MESH3DC.ResString[29450]);

						long i_rec = 1;
						foreach (ISuperElement3D sub in sECopy)
						{
							// Isotropic materials write the same conductivity three times;
							// orthotropic ones write separate x, y and z values.
							double xx = sub.SuperProps.LambdaMaterial;
							double yy = sub.SuperProps.LambdaMaterial;
							double zz = sub.SuperProps.LambdaMaterial;
							if (sub.SuperProps.IsOrthotropic)
							{
								xx = sub.SuperProps.Lambda;
								yy = sub.SuperProps.LambdaY;
								zz = sub.SuperProps.LambdaZ;
							}

							// The guid ends up in column 4, which readLamdas uses to match super
							// elements again.
							string line =
								String.Format(MESH3DC.ResString[29160],
									i_rec,
									xx, yy, zz, sub.ObjectGuid.ToString());
							sw.WriteLine(line);
							i_rec++;
						}
					}
					catch
					{
						throw;
					}
					sw.Close();
				}

				return (true);
			}
			catch (Exception)
			{
				// Any write error ends with false; the progress dialog is closed and the culture
				// restored in finally.
				return (false);
			}
			finally
			{
				Thread.CurrentThread.CurrentCulture = oldculture;

				if (wdlg != null)
				{
					wdlg.Close();
					wdlg = null;
				}
			}
		}

		private bool displayFileNotFoundErrMessage(string text)
		{
			// Shows the missing path and always returns false, so callers can return its result
			// directly.
			DialogResult dres = MessageBox.Show(String.Format(ResourceHelper.GetString(MESH3DC.ResString[22587]), text));
			return false;
		}

		/// <summary>
		/// Removes the macro elements with a volume below the minimum volume
		/// </summary>
		internal bool removeDegeneratedElements(MacroMesh theMesh)
		{
			// Elements are collected first and removed after each list has been walked, because a
			// list cannot change while it is being enumerated.
			int progressCount = 0;
			int faceCount = 0;
			bool removed = false;
			foreach (ISuperElement3D sEle in getAllMeshSuperElements())
			{
				List<MacroBaseEle> toRemove = new List<MacroBaseEle>();
				foreach (MacroBaseEle ele in sEle.MeshMacroEleList)
				{
					progressCount++;
					if ((progressCount % 500) == 0)
					{
						// Cancel checks run only when a progress control exists, every 500
						// elements.
						if (_detail.MeshProto != null)
						{
							if (_detail.MeshProto.Worker.CancellationPending)
							{
								this._doWorkArgs.Cancel = true;
								throw new Exception(MESH3DC.ResString[27255]);
							}
						}
					}
					// Absolute volume is used, so elements with reversed orientation are judged by
					// size alone.
					double volume = Math.Abs(ele.CalcVolume(theMesh));
					if (volume < MESH3D_MIN_VOLUME)
					{
						toRemove.Add(ele);
					}
				}
				if (toRemove.Count > 0)
				{
					removed = true;
					foreach (MacroBaseEle ele in toRemove)
					{
						sEle.MeshMacroEleList.Remove(ele);
					}
				}
			}
			if (removed)
			{
				// Boundary data is rebuilt only when something was removed.
				setupBoundaryObjectInfo(ref progressCount, ref faceCount);
			}
			return (removed);
		}

		/// <summary>
		/// Returns false without a message when none of the three files exists. When some exist, it
		/// shows the first missing one in the order node, element, conductivity and returns false.
		/// Otherwise it loads conductivities, then nodes, then elements, removes degenerated
		/// elements and, if present, restores temperatures and heat flows.
		/// </summary>
		internal bool CreateMeshFromFiles(MacroMesh theMesh, bool parabolic)
		{
			CyProgressDialog wdlg = null;
			CultureInfo oldculture = Thread.CurrentThread.CurrentCulture;

			try
			{
				string _postfix = getFileStringPostfix(parabolic);

				string _nodeName = _postfix.Replace(MESH3DC.ResString[8724], MESH3DC.ResString[28789]);
				string _elemearName = _postfix.Replace(MESH3DC.ResString[8724], MESH3DC.ResString[28814]);
				string _lambdaName = _postfix.Replace(MESH3DC.ResString[8724], MESH3DC.ResString[28845]);

				bool nodeExists = File.Exists(_nodeName);
				bool elementExists = File.Exists(_elemearName);
				bool lambdaExists = File.Exists(_lambdaName);

				if (!nodeExists)
				{
					if (!elementExists && !lambdaExists)
					{
						return (false);
					}
				}

				if (!nodeExists)
				{
					return (displayFileNotFoundErrMessage(_nodeName));
				}

				if (!elementExists)
				{
					return (displayFileNotFoundErrMessage(_elemearName));
				}

				if (!lambdaExists)
				{
					return (displayFileNotFoundErrMessage(_lambdaName));
				}

				List<ISuperElement3D> sECopy = getAllMeshSuperElements();

				// Create progress dialog
				wdlg = new CyProgressDialog();
				wdlg.Text = MESH3DC.ResString[29491];
				wdlg.OverallText = MESH3DC.ResString[29522];
				wdlg.ShowBothBars = false;
				wdlg.Show(Brivelin.CyCore.Application.MDIWindow);

				Thread.CurrentThread.CurrentCulture = new CultureInfo(MESH3DC.ResString[18482], false);

				// Must run first: it rebuilds the super element list in file order, and the
				// element rows refer to that order.
				readLamdas(_lambdaName, ref sECopy, wdlg);
				readNodes(_nodeName, theMesh, wdlg);
				readElements(_elemearName, theMesh, sECopy, wdlg);

				bool result = removeDegeneratedElements(theMesh);

				// The restoration file is optional and uses its own token in the same postfix.
				string _restorationFile = getFileStringPostfix(parabolic).Replace(MESH3DC.ResString[8724], MESH3DC.ResString[8737]);
				if (File.Exists(_restorationFile) == true)
				{
					readBoundaryRestoration(_restorationFile, theMesh, wdlg);
				}

				return (true);
			}
			catch (Exception)
			{
				// Any read or parse error shows one generic message and returns false.
				DialogResult dres = MessageBox.Show(ResourceHelper.GetString(MESH3DC.ResString[22546]));
				return (false);
			}
			finally
			{
				Thread.CurrentThread.CurrentCulture = oldculture;

				if (wdlg != null)
				{
					wdlg.Close();
					wdlg = null;
				}
			}
		}

		/// <summary>
		/// Linear search comparing guid strings; null when no super element matches.
		/// </summary>
		private static ISuperElement3D findSEleItemWithGuidString(List<ISuperElement3D> seleCol, string guid)
		{
			foreach (ISuperElement3D col in seleCol)
			{
				if (col.ObjectGuid.ToString() == guid)
				{
					return (col);
				}
			}
			return (null);
		}

		/// <summary>
		/// Empties every super element's macro list, then rebuilds sEleCollection in the file's
		/// order from the guid in column 4. Super elements not named in the file are left out.
		/// </summary>
		private static void readLamdas(
			string path,
			ref List<ISuperElement3D> sEleCollection,
			CyProgressDialog wdlg)
		{
			List<ISuperElement3D> newSECol = new List<ISuperElement3D>();

			// Clean up old macro elements
			foreach (ISuperElement3D item in sEleCollection)
			{
				item.MeshMacroEleList = new BaseList<MacroBaseEle>();
			}

			using (StreamReader sr = File.OpenText(path))
			{
				LineParse lp = new LineParse(sr);
				string[] rows = lp.ParseLine();

				// The first field of the first parsed row is the entry count.
				int nodeCount = Convert.ToInt32(rows[0]);

				for (int j = 0; j < nodeCount; j++)
				{
					rows = lp.ParseLine();
					ISuperElement3D seleSource;

					// rows[4] is the guid string
					if ((seleSource = findSEleItemWithGuidString(sEleCollection, rows[4])) != null)
					{
						newSECol.Add(seleSource);
					}
				}
				sr.Close();
			}

			sEleCollection = newSECol;
		}

		/// <summary>
		/// Returns without error when the file is missing. Each row gives x, y and z in columns 1
		/// to 3 and the type byte in column 4, and nodes are appended in file order.
		/// </summary>
		private static void readNodes(string path, MacroMesh theMesh, CyProgressDialog wdlg)
		{
			if (!File.Exists(path))
			{
				return;
			}

			using (StreamReader sr = File.OpenText(path))
			{
				try
				{
					LineParse lp = new LineParse(sr);
					string[] rows = lp.ParseLine();
					if (rows != null)
					{
						int nodeCount = Convert.ToInt32(rows[0]);
						int step = Math.Max(nodeCount / 50, 10);
						// Same step rule as the writer: about 50 progress steps, with a step of at
						// least 10.
						wdlg.OverallMaximum = nodeCount / step;

						for (int i = 0; i < nodeCount; i++)
						{
							// Update progress dialog
							if ((wdlg != null) && ((i % step) == 0))
							{
								wdlg.OverallText = String.Format(MESH3DC.ResString[29533], i, nodeCount);
								wdlg.OverallValue++;
							}

							rows = lp.ParseLine();
							MeshNode node = new MeshNode(
								Convert.ToDouble(rows[1]), Convert.ToDouble(rows[2]), Convert.ToDouble(rows[3]),
								Convert.ToByte(rows[4]));
							theMesh.coords.Add(node);
						}
					}
				}
				catch
				{
					throw;
				}
				sr.Close();
			}
		}

		/// <summary>
		/// Node and super element references in the file are 1-based and become 0-based here.
		/// </summary>
		private static void readElements(string path, MacroMesh theMesh, List<ISuperElement3D> sEleCollection, CyProgressDialog wdlg)
		{
			using (StreamReader sr = File.OpenText(path))
			{
				try
				{
					LineParse lp = new LineParse(sr);
					string[] rows = lp.ParseLine();
					// These buffers are shared by all rows; six entries cover the largest face
					// count.
					byte[] faceFlags = new byte[6];
					int[] faceInds = new int[6];

					int elementCount = Convert.ToInt32(rows[0]);
					int step = Math.Max(elementCount / 50, 10);
					if (wdlg != null)
					{
						wdlg.OverallMaximum = elementCount / step;
					}

					for (int i = 0; i < elementCount; i++)
					{
						// Update progress dialog
						if ((wdlg != null) && ((i % step) == 0))
						{
							wdlg.OverallText = String.Format(MESH3DC.ResString[29586], i, elementCount);
							wdlg.OverallValue++;
						}

						rows = lp.ParseLine();
						// Rows of exactly 10 fields have no type column: super element in column
						// 1, four nodes in columns 2 to 5 and four face flags in columns 6 to 9.
						if (rows.Length == 10)
						{
							ISuperElement3D sele = sEleCollection[Convert.ToInt32(rows[1]) - 1];
							MacroTetraeder tetra = new MacroTetraeder(sele,
								Convert.ToInt32(rows[2]) - 1, Convert.ToInt32(rows[3]) - 1,
								Convert.ToInt32(rows[4]) - 1, Convert.ToInt32(rows[5]) - 1, false);
							readBoundaryFaces(4, 6, rows, faceFlags, faceInds, sele, tetra);
							sele.MeshMacroEleList.Add(tetra);
						}
						else
						{
							int elementType = Convert.ToInt32(rows[1]);
							ISuperElement3D sele = sEleCollection[Convert.ToInt32(rows[2]) - 1];
							// Otherwise column 1 is the type: 1 is a tetraeder with flags from
							// column 7, 2 is an eight-node prism with nodes in columns 3 to 10 and
							// six flags from column 11. Other types are skipped.
							switch (elementType)
							{
								case 1:
									MacroTetraeder tetra = new MacroTetraeder(sele,
										Convert.ToInt32(rows[3]) - 1, Convert.ToInt32(rows[4]) - 1,
										Convert.ToInt32(rows[5]) - 1, Convert.ToInt32(rows[6]) - 1, false);
									readBoundaryFaces(4, 7, rows, faceFlags, faceInds, sele, tetra);
									sele.MeshMacroEleList.Add(tetra);
									break;
								case 2:
									int[] nodes = new int[]
									{
										Convert.ToInt32(rows[3]) - 1, Convert.ToInt32(rows[4]) - 1,
										Convert.ToInt32(rows[5]) - 1, Convert.ToInt32(rows[6]) - 1,
										Convert.ToInt32(rows[7]) - 1, Convert.ToInt32(rows[8]) - 1,
										Convert.ToInt32(rows[9]) - 1, Convert.ToInt32(rows[10]) - 1
									};
									MacroPrism8 prism = new MacroPrism8(sele, nodes);
									readBoundaryFaces(6, 11, rows, faceFlags, faceInds, sele, prism);
									sele.MeshMacroEleList.Add(prism);
									break;
							}
						}
					}
				}
				catch
				{
					throw;
				}
				sr.Close();
			}
		}

		/// <summary>
		/// Keeps only non-zero flags, together with their face positions; for example, flags
		/// 0,3,0,1 give face indices [1,3] and flags [3,1]. With no non-zero flag the element's
		/// boundary arrays are left untouched.
		/// </summary>
		private static void readBoundaryFaces(byte faceCount, byte firstColumn, string[] rows,
			byte[] faceFlags, int[] faceInds, ISuperElement3D sele, MacroFemEle element)
		{
			int count = 0;
			for (int i = 0; i < faceCount; i++)
			{
				byte flag = Convert.ToByte(rows[firstColumn + i]);
				if (flag != 0)
				{
					faceFlags[count] = flag;
					faceInds[count] = i;
					count++;
				}
			}
			if (count > 0)
			{
				element.BoundaryFaceInds = new int[count];
				element.BoundaryFaceFlags = new byte[count];
				for (int i = 0; i < count; i++)
				{
					element.BoundaryFaceInds[i] = faceInds[i];
					element.BoundaryFaceFlags[i] = faceFlags[i];
				}
			}
		}

		private static void readBoundaryRestoration(string path, MacroMesh theMesh, CyProgressDialog wdlg)
		{
			if (theMesh == null)
			{
				return;
			}

			using (StreamReader sr = File.OpenText(path))
			{
				try
				{
					LineParse lp = new LineParse(sr);
					string[] rows = lp.ParseLine();

					// The first block gives one temperature per node in column 1, applied by row
					// position, so the nodes must already be loaded.
					int elementCount = Convert.ToInt32(rows[0]);
					int step = Math.Max(elementCount / 50, 10);
					wdlg.OverallMaximum = elementCount / step;

					// for each node get temperature value
					for (int i = 0; i < elementCount; i++)
					{
						// Update progress dialog
						if ((wdlg != null) && ((i % step) == 0))
						{
							wdlg.OverallText = String.Format(MESH3DC.ResString[29643], i, elementCount);
							wdlg.OverallValue++;
						}

						rows = lp.ParseLine();

						theMesh.coords[i].temperature = Convert.ToDouble(rows[1]);
					}

					// reset current boundary faces
					theMesh.heatFlows.Clear();

					// read boundary faces
					rows = lp.ParseLine();

					elementCount = Convert.ToInt32(rows[0]);
					for (int i = 0; i < elementCount; i++)
					{
						rows = lp.ParseLine();

						// Columns 1 to 6 build the entry; columns 7 and 8 give the minimum face
						// temperature and its node.
						var newBoundaryFace = new BoundaryFlowEntry3D(
							Convert.ToInt32(rows[1]), Convert.ToInt32(rows[2]),
							Convert.ToDouble(rows[3]), Convert.ToDouble(rows[4]), Convert.ToDouble(rows[5]),
							Convert.ToDouble(rows[6]));

						// set additional info
						newBoundaryFace.minFaceTemp = Convert.ToDouble(rows[7]);
						newBoundaryFace.minFaceTempNode = Convert.ToInt32(rows[8]);

						theMesh.heatFlows.Add(newBoundaryFace);
					}
				}
				catch { }
				sr.Close();
			}
		}

		/// <summary>
		/// Moves target onto src's position and type. LowestIndex -1 marks it as handled, and
		/// removeOnCornerlNodeFromMacroStructure skips nodes marked this way.
		/// </summary>
		internal static void syncWith(MeshNode target, MeshNode src)
		{
			target.coord.CopyValuesFrom(src.coord);
			target.type = src.type;
			target.Inds.LowestIndex = -1;
		}

		/// <summary>
		/// True when both nodes lie within MESH3D_EDGEABOUT_EPS of one face plane and on the same
		/// contour segment. The index wraps around, so for a four-point contour the last segment
		/// runs from point 3 back to point 0.
		/// </summary>
		internal static bool isEdgeBorderSharedWithSuperElement(MeshSuperElement se, MeshNode n1, MeshNode n2)
		{
			foreach (Poly3Ex p in se.tmpFaces)
			{
				double d1 = Math.Abs(p.GetPolygonPlane().GetDistance(n1.coord));
				double d2 = Math.Abs(p.GetPolygonPlane().GetDistance(n2.coord));

				if ((d1 < MESH3D_EDGEABOUT_EPS) && (d2 < MESH3D_EDGEABOUT_EPS))
				{
					foreach (Poly3 cp in p.Contours)
					{
						for (int i = 0; i < cp.Points.Count; i++)
						{
							int i1 = (i + 1) % cp.Points.Count;

							Vector3 o1 = cp.Points[i];
							Vector3 o2 = cp.Points[i1];

							if (Vector3.OnLineSegment(n1.coord, o1, o2, MESH3D_EDGEABOUT_EPS))
							{
								if (Vector3.OnLineSegment(n2.coord, o1, o2, MESH3D_EDGEABOUT_EPS))
								{
									return true;
								}
							}
						}
					}
				}
			}
			return false;
		}

		private void removeNodeFromMacroStructure(MacroMesh m, MeshNode node)
		{
			// Only corner nodes pull their neighbours in; other nodes are left as they are.
			if (node.IsOnCorner)
			{
				foreach (int i in node.Inds.NeighbourIndexes)
				{
					removeOnCornerlNodeFromMacroStructure(m, node, i);
				}
			}
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="theMesh"></param>
		/// <param name="node">vector we send</param>
		/// <param name="theOtherOne">index of recieved vector</param>
		private void removeOnCornerlNodeFromMacroStructure(MacroMesh theMesh, MeshNode node, int theOtherOne)
		{
			// A neighbour is skipped when already synced, fixed, a corner, or next to a super
			// element. Otherwise, when closer than the mesh's minimum edge length, it is merged
			// into node. Edge nodes merge only along a shared super element border, and plane
			// nodes never merge.
			MeshNode remove = theMesh.coords[theOtherOne];

			// Exit if we dont need to calculate removal
			if (remove.Inds.LowestIndex < 0)
			{
				return;
			}
			if (remove.IsFix == true)
			{
				return;
			}
			if (remove.IsOnCorner == true)
			{
				return;
			}
			if (remove.IsNeigbourToSuperEle == true)
			{
				return;
			}

			// remove
			if (node.coord.GetDistanceTo(remove.coord) < theMesh.minEdgeLen)
			{
				if (remove.IsOnEdge == true)
				{
					foreach (MeshSuperElement se in _meshRefList)
					{
						if (isEdgeBorderSharedWithSuperElement(se, node, remove) == true)
						{
							syncWith(remove, node);
							return;
						}
					}
					return;
				}
				// Plane nodes are not removed, this would create an irregular mesh on plane constructions
				if (remove.IsOnPlane == true)
				{
					return;
				}

				syncWith(remove, node);
			}
		}

		private static int sealSingeUsingFinite(
			NodeIndexer indexer, ref int lowestIndex, MeshSuperElement se,
			ISuperElement3D checkWithEle, MeshSuperElementItem item)
		{
			// Adds the new solid to the super element's own macro element list.
			return (sealSingeUsingFinite(indexer, ref lowestIndex, se, checkWithEle, item, checkWithEle.MeshMacroEleList));
		}

		private static int sealSingeUsingFinite(
			NodeIndexer indexer, ref int lowestIndex, MeshSuperElement se,
			ISuperElement3D checkWithEle, MeshSuperElementItem item, BaseList<MacroBaseEle> checkWithEleList)
		{
			// Builds a MacroSolid whose faces are the part's faces as node index rings; indexing
			// starts from the part's lowest index.
			MacroSolid macroSolid = new MacroSolid(checkWithEle);
			macroSolid.InitiateFaceList();

			lowestIndex = item.GetLowestIndexInvolved();

			foreach (Poly3Ex q in item.SubTetraeder.FacesPolys())
			{
				// Only the first contour of each face is indexed.
				Poly3 p = q.Contours[0];
				int s = p.Points.Count;
				NodeIndexer.IndexResult[] indexResult = new NodeIndexer.IndexResult[s];
				for (int i = 0; i < s; i++)
				{
					indexResult[i] = indexer.UpdateIndexVector(lowestIndex, p.Points[i], se);
				}

				#region delete record on same value
				int[] indexInts = new int[s];
				for (int i = 0; i < s; i++) indexInts[i] = indexResult[i].indexValue;
				bool sameValueFlag = false;
				// Runs of equal indices, including the wrap from last to first, mean points merged
				// into one node.
				for (int i = 0; i < s; i++)
					if (indexInts[i] == indexInts[(i + 1) % s]) sameValueFlag = true;
				if (sameValueFlag == true)
				{
					List<int> temp = new List<int>();
					int indexValue = indexInts[0];
					temp.Add(indexValue);
					// Removes repeated neighbours. For example, [5,5,7,9] and [5,7,9,5] both
					// become [5,7,9], while [5,5,5,7] becomes [5,7] and is dropped because a face
					// needs three nodes.
					for (int i = 1; i < s; i++)
					{
						if (indexInts[i] != indexValue)
						{
							if (i == s - 1)
							{
								if (indexInts[i] != indexInts[0])
								{
									temp.Add(indexInts[i]);
								}
							}
							else
							{
								temp.Add(indexInts[i]);
							}
							indexValue = indexInts[i];
						}
					}
					if (temp.Count < 3)
					{
						indexInts = null;
					}
					else
					{
						indexInts = new int[temp.Count];
						for (int i = 0; i < temp.Count; i++)
						{
							indexInts[i] = temp[i];
						}
					}
				}
				#endregion

				if (indexInts != null)
				{
					macroSolid.AddFace(indexInts);
				}
			}

			macroSolid.TransferListToArray();
			// Fewer than four faces cannot close a volume, so such a solid is not added.
			if (macroSolid.Faces.Length > 3)
			{
				checkWithEleList.Add(macroSolid);
			}

			return (lowestIndex);
		}

		private static void createMacroElementWithBrickPrimitive(
			NodeIndexer indexer, ref int globalLastIndex, ref int globalLastTetraederIndex, ref int globalLastTriaIndex,
			Vector3 inner0, Vector3 inner1,
			ISuperElement3D sEle, MeshSuperElementItem sub, MeshSuperElement elementRef)
		{
			try
			{
				// After this call globalLastTriaIndex gives the bottom layer of the brick, and the
				// top layer is one above it.
				sub.GetBrickCorners(inner0, inner1, ref globalLastIndex, ref globalLastTetraederIndex, ref globalLastTriaIndex);

				int layer = globalLastTriaIndex;
				// Corners go around the bottom layer as x0y0, x1y0, x1y1, x0y1 and then the same
				// on the top layer, so node i + 4 sits above node i.
				NodeIndexer.IndexResult[] corners = new NodeIndexer.IndexResult[]
				{
					indexer.UpdateIndexVector(layer, inner0.x, inner0.y, elementRef),
					indexer.UpdateIndexVector(layer, inner1.x, inner0.y, elementRef),
					indexer.UpdateIndexVector(layer, inner1.x, inner1.y, elementRef),
					indexer.UpdateIndexVector(layer, inner0.x, inner1.y, elementRef),
					indexer.UpdateIndexVector(layer + 1, inner0.x, inner0.y, elementRef),
					indexer.UpdateIndexVector(layer + 1, inner1.x, inner0.y, elementRef),
					indexer.UpdateIndexVector(layer + 1, inner1.x, inner1.y, elementRef),
					indexer.UpdateIndexVector(layer + 1, inner0.x, inner1.y, elementRef)
				};
				int[] nodes = new int[]
				{
					corners[0].indexValue, corners[1].indexValue, corners[2].indexValue, corners[3].indexValue,
					corners[4].indexValue, corners[5].indexValue, corners[6].indexValue, corners[7].indexValue
				};

				// Counts, for each corner, how many ring neighbours and how many vertical partners
				// share its position; prev and next wrap within each layer of four.
				for (int i = 0; i < 4; i++)
				{
					int prev = (i + 3) % 4;
					int next = (i + 1) % 4;
					if (corners[i].position.Equals(corners[prev].position))
					{
						corners[i].connectionCount += 1;
					}
					if (corners[i].position.Equals(corners[next].position))
					{
						corners[i].connectionCount += 1;
					}
					if (corners[i].position.Equals(corners[i + 4].position))
					{
						corners[i].connectionCount += 1;
					}
					if (corners[i + 4].position.Equals(corners[prev + 4].position))
					{
						corners[i + 4].connectionCount += 1;
					}
					if (corners[i + 4].position.Equals(corners[next + 4].position))
					{
						corners[i + 4].connectionCount += 1;
					}
					if (corners[i + 4].position.Equals(corners[i].position))
					{
						corners[i + 4].connectionCount += 1;
					}
				}

				// The cuboid keeps the eight node indices in the corner order above.
				MacroCuboid cuboid = new MacroCuboid(sEle);
				cuboid.nodes = nodes;
				sEle.MeshMacroEleList.Add(cuboid);
			}
			catch
			{
			}
		}

		/// <summary>
		/// Per-axis box test, not a distance: (0,0,0) matches (0.00004,0.00004,0.00004) but not
		/// (0.00006,0,0).
		/// </summary>
		internal static bool isSameCoord(Vector3 a, Vector3 b)
		{
			if (a.x < b.x - MESH3D_TEST_SAME_COORD)
			{
				return (false);
			}
			if (a.y < b.y - MESH3D_TEST_SAME_COORD)
			{
				return (false);
			}
			if (a.z < b.z - MESH3D_TEST_SAME_COORD)
			{
				return (false);
			}
			if (a.x > b.x + MESH3D_TEST_SAME_COORD)
			{
				return (false);
			}
			if (a.y > b.y + MESH3D_TEST_SAME_COORD)
			{
				return (false);
			}
			if (a.z > b.z + MESH3D_TEST_SAME_COORD)
			{
				return (false);
			}
			return (true);
		}

		#endregion

		/// <summary>
		/// Generates the macro mesh of the detail
		/// </summary>
		/// <param name="updatePanel">panel showing the mesh progress</param>
		/// <returns>false if the user cancelled</returns>
		internal bool createMesh(Brivelin.PlugIns.PsiTherm3D.Forms.MeshCreatorControl updatePanel)
		{
			// The detail gets the progress control and this generator first, so every step below
			// can report progress and Reset can find the mesh data.
			try
			{
				_detail.MeshProto = updatePanel;
				_detail.mesh3D = this;

				// Build solid geometry of all child elements
				foreach (AECElement child in _detail.Children)
				{
					NcElement element = child as NcElement;
					if (element != null)
					{
						((BConstructionalElement) element).ConstructSolidGeometry();
						// Every NcElement child builds its solid geometry before collision checks
						// and meshing read the solids.
						bool hide = element.IsHide;
					}
				}

				checkSolidCollisions();

				List<ISuperElement3D> sEleRefCopy = getAllMeshSuperElements();
				// createMesh returns true as soon as createFiniteMesh returns.
				createFiniteMesh(sEleRefCopy);
				return true;
			}
			catch (Exception ex)
			{
				// Check if it was the users interrupt. If not,
				// throw...
				if (ex.Message == MESH3DC.ResString[27255])
				{
					Reset();
					return false; // User Interrupt
				}
				else
				{
					throw new Exception(ex.Message, ex.InnerException);
				}
			}
		}

		/// <summary>
		/// Builds the grid and the macro elements of all super elements
		/// </summary>
		internal bool createFiniteMesh(List<ISuperElement3D> superEleList)
		{
			// Sets the sizes, creates one MeshSuperElement per solid and finds inclined faces. It
			// then builds and divides the grid, rejects grids with over 10,000,000 cells, creates
			// finite parts and builds the macro mesh.
			DateTime now = DateTime.Now;
			_startTicks = now.Ticks;
			_maxMeshFineness = Math.Max(0.001, _detail.DetailProps.CalcMaxFiniteElementSize);
			_maxMeshBorderFineness = Math.Max(0.001, _detail.DetailProps.CalcMaxiFiniteElementSizeOnBorder);
			bool useVariableSize = _detail.DetailProps.CalcWithVariableElementSize;
			bool hasInclinedFaces = false;
			_meshRefList.Clear();

			foreach (ISuperElement3D sEle in superEleList)
			{
				sEle.MeshRefList = new BaseList<MeshSuperElement>();
				foreach (Solid solid in sEle.Solids)
				{
					MeshSuperElement meshEle = new MeshSuperElement(this, sEle, solid);
					_meshRefList.Add(meshEle);
					sEle.MeshRefList.Add(meshEle);
					solidToViewList(solid);

					// Once one inclined face is found, later solids are no longer tested.
					if (!hasInclinedFaces)
					{
						foreach (Poly3Ex face in solid.FacesPolys())
						{
							Plane plane = face.GetPolygonPlane();
							if (plane != null)
							{
								double dx = Math.Abs(Vector3.DotProduct(plane.Normal, Vector3.unitX));
								double dy = Math.Abs(Vector3.DotProduct(plane.Normal, Vector3.unitY));
								double dz = Math.Abs(Vector3.DotProduct(plane.Normal, Vector3.unitZ));
								// A face is inclined when its normal lines up with no axis. For
								// example, normal (0.6,0.8,0) gives 0.6, 0.8 and 0, so it is
								// inclined.
								if (Math.Abs(dx - 1.0) > 1e-6 && Math.Abs(dy - 1.0) > 1e-6 && Math.Abs(dz - 1.0) > 1e-6)
								{
									hasInclinedFaces = true;
									break;
								}
							}
						}
					}
				}
			}

			startUpMeshCalcView();
			_indexer.Clear();

			int variableCount = 0;
			foreach (MeshSuperElement meshEle in _meshRefList)
			{
				bool isLarge = false;
				if (useVariableSize)
				{
					// With variable size, a solid counts as large when its volume reaches the
					// indicator volume; its grid lines are then flagged dense.
					isLarge = meshEle.GetVolume() >= _detail.DetailProps.CalcIndicatorVariableElementSize;
					if (isLarge)
					{
						variableCount++;
					}
				}

				meshEle.GridRange = new GridRange(_indexer);
				foreach (Poly3Ex face in meshEle.SolidRef.FacesPolys())
				{
					foreach (Poly3 contour in face.Contours)
					{
						foreach (Vector3 point in contour.Points)
						{
							// Every contour point adds its coordinates as grid lines; each line
							// also records one dense flag for each point that uses it.
							GridLine xLine = _indexer.AddX(point.x);
							GridLine yLine = _indexer.AddY(point.y);
							GridLine zLine = _indexer.AddZ(point.z);
							if (useVariableSize)
							{
								xLine.DenseFlags.Add(isLarge);
								yLine.DenseFlags.Add(isLarge);
								zLine.DenseFlags.Add(isLarge);
							}
							meshEle.GridRange.AddX(xLine);
							meshEle.GridRange.AddY(yLine);
							meshEle.GridRange.AddZ(zLine);
						}
					}
				}
			}

			_indexer.Sort();
			foreach (MeshSuperElement meshEle in _meshRefList)
			{
				// Ranges are updated only after sorting, because their start and end indices refer
				// to the sorted line arrays.
				meshEle.GridRange.Update();
			}

			if (useVariableSize && variableCount > 0)
			{
				adjustVariableGridLines();
			}

			_indexer.CalculateDivisions(_maxMeshFineness, _maxMeshBorderFineness);

			// For example, 300 × 300 × 120 lines give 10,800,000 cells, which is over the limit,
			// so the grid is cleared and meshing stops.
			if (_indexer.XLines.Length * _indexer.YLines.Length * _indexer.ZLines.Length > 10000000)
			{
				MessageBox.Show(ResourceHelper.GetString(MESH3DC.ResString[24214]), "",
					MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				_indexer.Clear();
				return false;
			}

			paintMeshSuperElementsNames(MESH3DC.ResString[29708]);
			paintMeshSuperElementsNames(MESH3DC.ResString[29842], MESH3DC.ResString[23071]);
			paintMeshSuperElementsNames(MESH3DC.ResString[29708]);
			reportCalculateStatus();

			int partCount = 0;
			foreach (MeshSuperElement meshEle in _meshRefList)
			{
				meshEle.CreateFiniteSolidElements(ParentDetail.DetailProps.DrawMacroElementSolids);
				partCount += meshEle.PartList.Count;
			}

			paintMeshSuperElementsNames(MESH3DC.ResString[29708]);
			paintMeshSuperElementsNames(MESH3DC.ResString[29911], MESH3DC.ResString[23090],
				MESH3DC.ResString[1] + partCount.ToString());
			reportCalculateStatus();

			// hasInclinedFaces decides whether createMacroElementMesh prepares sewing planes.
			if (!createMacroElementMesh(hasInclinedFaces))
			{
				return false;
			}

			paintMeshSuperElementsNames("");
			paintMeshSuperElementsNames(MESH3DC.ResString[29978], MESH3DC.ResString[23109]);
			paintMeshSuperElementsNames("");
			paintMeshSuperElementsNames(MESH3DC.ResString[29995], MESH3DC.ResString[22171]);

			now = DateTime.Now;
			TimeSpan duration = new TimeSpan(now.Ticks - _startTicks);
			// The elapsed time is shown as days, hours, minutes and seconds.
			string text = String.Format(MESH3DC.ResString[30074],
				duration.Days.ToString(), duration.Hours.ToString(), duration.Minutes.ToString(), duration.Seconds.ToString());
			paintMeshSuperElementsNames(text);
			paintMeshSuperElementsNames("");
			reportCalculateStatus();
			return true;
		}

		/// <summary>
		/// Removes the dense grid lines between two coarse grid lines of each super element
		/// </summary>
		private void adjustVariableGridLines()
		{
			_indexer.ResetFlags();
			foreach (MeshSuperElement meshEle in _meshRefList)
			{
				int xStart = meshEle.GridRange.XStart;
				int xEnd = meshEle.GridRange.XEnd;
				if (!_indexer.XLines[xStart].IsDense && !_indexer.XLines[xEnd].IsDense)
				{
					for (int i = xStart + 1; i < xEnd; i++)
					{
						_indexer.XLines[i].IsDense = false;
					}
				}

				int yStart = meshEle.GridRange.YStart;
				int yEnd = meshEle.GridRange.YEnd;
				if (!_indexer.YLines[yStart].IsDense && !_indexer.YLines[yEnd].IsDense)
				{
					for (int i = yStart + 1; i < yEnd; i++)
					{
						_indexer.YLines[i].IsDense = false;
					}
				}

				int zStart = meshEle.GridRange.ZStart;
				int zEnd = meshEle.GridRange.ZEnd;
				if (!_indexer.ZLines[zStart].IsDense && !_indexer.ZLines[zEnd].IsDense)
				{
					for (int i = zStart + 1; i < zEnd; i++)
					{
						_indexer.ZLines[i].IsDense = false;
					}
				}
			}
		}

		/// <summary>
		/// Searches overlapping solids of different super elements and asks the user whether to go on
		/// </summary>
		private void checkSolidCollisions()
		{
			// Tests every pair of solids from different super elements, each pair once, on copies
			// so the originals stay intact. It counts an overlap only when the overlap is real and
			// smaller than both solids, and asks the user whether to go on.
			PsiDetail3DElement detail = _detail;
			detail.CollisionSolids.Clear();
			paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
			paintMeshSuperElementsNames(MESH3DC.ResString[30107], MESH3DC.ResString[23128]);
			paintMeshSuperElementsNames(MESH3DC.ResString[27088]);
			reportCalculateStatus();

			List<ISuperElement3D> superElements = detail.GetISuperElement3DCollection();
			int count = superElements.Count;
			for (int first = 0; first < count; first++)
			{
				ISuperElement3D firstEle = superElements[first];
				for (int second = first + 1; second < count; second++)
				{
					ISuperElement3D secondEle = superElements[second];
					foreach (Solid firstSolid in firstEle.Solids)
					{
						foreach (Solid secondSolid in secondEle.Solids)
						{
							try
							{
								Solid firstCopy = new Solid(firstSolid);
								Solid secondCopy = new Solid(secondSolid);
								Solid intersection = Solid.Intersection(firstCopy, secondCopy);
								if (intersection.IntegrityTest)
								{
									double volume = Math.Abs(intersection.Volume());
									if (Math.Abs(volume) > MESH3D_EPS)
									{
										double firstVolume = Math.Abs(firstSolid.Volume());
										double secondVolume = Math.Abs(secondSolid.Volume());
										// A solid fully inside the other is not counted: with
										// volumes 2 and 3 an overlap of 0.5 is a collision, but an
										// overlap of 2 is not.
										if (firstVolume > volume + 1e-10 && secondVolume > volume + 1e-10)
										{
											int number = detail.CollisionSolids.Count + 1;
											string text = ResourceHelper.GetString(MESH3DC.ResString[23147]) + MESH3DC.ResString[1];
											text += MESH3DC.ResString[1];
											text += number.ToString();
											paintMeshSuperElementsNames(text);
											reportCalculateStatus();

											text = ResourceHelper.GetString(MESH3DC.ResString[23166]);
											text += MESH3DC.ResString[1];
											// Super elements are reported by their 0-based
											// position in the collection, followed by the material
											// name.
											text += first.ToString();
											text += MESH3DC.ResString[30178];
											text += firstEle.SuperProps.Material.Name;
											text += MESH3DC.ResString[30187];
											paintMeshSuperElementsNames(text);
											reportCalculateStatus();

											text = MESH3DC.ResString[30190];
											paintMeshSuperElementsNames(text);
											reportCalculateStatus();

											text = ResourceHelper.GetString(MESH3DC.ResString[23166]);
											text += MESH3DC.ResString[1];
											text += second.ToString();
											text += MESH3DC.ResString[30178];
											text += secondEle.SuperProps.Material.Name;
											text += MESH3DC.ResString[30187];
											paintMeshSuperElementsNames(text);
											reportCalculateStatus();

											detail.CollisionSolids.Add(intersection);
										}
									}
								}
								// The copies are cleared only when no exception occurred; errors
								// in the boolean operation are ignored for that pair.
								firstCopy.Clear();
								secondCopy.Clear();
							}
							catch
							{
							}
						}
					}
				}
			}

			if (detail.CollisionSolids.Count > 0)
			{
				string message = ResourceHelper.GetString(MESH3DC.ResString[23202]);
				string caption = ResourceHelper.GetString(MESH3DC.ResString[23221]);
				if (MessageBox.Show(message, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.No)
				{
					// Answering No cancels the run through the same cancel exception that
					// createMesh catches.
					this._doWorkArgs.Cancel = true;
					throw new Exception(MESH3DC.ResString[27255]);
				}
			}
			else
			{
				paintMeshSuperElementsNames(MESH3DC.ResString[30201], MESH3DC.ResString[23240]);
				reportCalculateStatus();
			}
		}

		#endregion

		#region Helper methods
		/// <summary>
		/// Get some mesh structures from macro elements
		/// </summary>
		/// <returns></returns>
		internal List<ISuperElement3D> getAllMeshSuperElements()
		{
			// Each call asks the detail again, so the result follows any change to its children.
			return (_detail.GetISuperElement3DCollection());
		}

		internal static Solid GetFiniteMachtrixBox()
		{
			return null;
		}

		internal void updatePollyStructs()
		{
		}

		#endregion
	}
}
