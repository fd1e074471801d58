/*
 * Generates a box mesh centred on the origin. Its edge lengths along X, Y and Z are held in three
 * fields, each defaulting to 1. Each size setter and CopyFrom store the new value and then call
 * RebuildMesh(true). BuildMesh halves the sizes and emits six four-vertex faces plus eight corner
 * snap points.
 */
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

namespace A
{
	internal class BoxNode : GeneratedGeometryNode
	{
		#region Attributes
		/// <summary>
		/// These are full edge lengths, not half-extents; BuildMesh halves them so the box spans
		/// -size/2 to +size/2 on each axis.
		/// </summary>
		double sizeX = 1;
		double sizeZ = 1;
		double sizeY = 1;
		#endregion Attributes
		
		#region Constructors
		public BoxNode(ISceneNodeFactory factory) : base(factory)
		{
		}
		#endregion Constructors
		
		#region Properties
		public double SizeX
		{
			get
			{
				return sizeX;
			}
			set
			{
				sizeX = value;
				// RebuildMesh is called on every assignment, so setting all three sizes one after
				// another calls it three times.
				RebuildMesh(true);
			}
		}
		
		public double SizeZ
		{
			get
			{
				return sizeZ;
			}
			set
			{
				sizeZ = value;
				RebuildMesh(true);
			}
		}
		
		public double SizeY
		{
			get
			{
				return sizeY;
			}
			set
			{
				sizeY = value;
				RebuildMesh(true);
			}
		}
		#endregion Properties
		
		#region Methods
		public override void CopyFrom(ISceneNode sourceNode, bool cloneMaterials, bool cloneTextures)
		{
			// The type is checked before base.CopyFrom runs, so a mismatched source throws before
			// any base state is copied.
			if(!(sourceNode is BoxNode))
				throw new BaseInvalidOperationException(LN.L(241289));
			base.CopyFrom(sourceNode, cloneMaterials, cloneTextures);
			// The fields are written directly instead of through the setters, so RebuildMesh is
			// called once at the end rather than three times.
			sizeX = ((BoxNode)sourceNode).SizeX;
			sizeZ = ((BoxNode)sourceNode).SizeZ;
			sizeY = ((BoxNode)sourceNode).SizeY;
			RebuildMesh(true);
		}

		protected override void BuildMesh()
		{
			base.BuildMesh();
			// Example: SizeX 2, SizeY 4 and SizeZ 6 give half-extents 1, 2 and 3, so x spans [-1,
			// 1], y spans [-2, 2] and z spans [-3, 3].
			double halfX = sizeX / 2;
			double halfZ = sizeZ / 2;
			double halfY = sizeY / 2;
			// AddVertex takes a position, a normal and a texture (u, v). Four calls followed by
			// AddFace make one quad; this one is the +Z face with normal (0, 0, 1).
			AddVertex(-halfX, -halfY, halfZ, 0, 0, 1, 0, 0);
			AddVertex(halfX, -halfY, halfZ, 0, 0, 1, 0, 1);
			AddVertex(halfX, halfY, halfZ, 0, 0, 1, 1, 1);
			AddVertex(-halfX, halfY, halfZ, 0, 0, 1, 1, 0);
			AddFace();
			// The -Z face lists its corners in the reverse order of the +Z face, so both wind the
			// same way when seen from outside the box.
			AddVertex(-halfX, -halfY, -halfZ, 0, 0, -1, 1, 0);
			AddVertex(-halfX, halfY, -halfZ, 0, 0, -1, 0, 0);
			AddVertex(halfX, halfY, -halfZ, 0, 0, -1, 0, 1);
			AddVertex(halfX, -halfY, -halfZ, 0, 0, -1, 1, 1);
			AddFace();
			// The remaining quads are the +Y, -Y, -X and +X faces, each with its outward
			// axis-aligned normal.
			AddVertex(halfX, halfY, -halfZ, 0, 1, 0, 0, 1);
			AddVertex(-halfX, halfY, -halfZ, 0, 1, 0, 1, 1);
			AddVertex(-halfX, halfY, halfZ, 0, 1, 0, 1, 0);
			AddVertex(halfX, halfY, halfZ, 0, 1, 0, 0, 0);
			AddFace();
			AddVertex(halfX, -halfY, -halfZ, 0, -1, 0, 1, 1);
			AddVertex(halfX, -halfY, halfZ, 0, -1, 0, 1, 0);
			AddVertex(-halfX, -halfY, halfZ, 0, -1, 0, 0, 0);
			AddVertex(-halfX, -halfY, -halfZ, 0, -1, 0, 0, 1);
			AddFace();
			AddVertex(-halfX, halfY, -halfZ, -1, 0, 0, 0, 1);
			AddVertex(-halfX, -halfY, -halfZ, -1, 0, 0, 1, 1);
			AddVertex(-halfX, -halfY, halfZ, -1, 0, 0, 1, 0);
			AddVertex(-halfX, halfY, halfZ, -1, 0, 0, 0, 0);
			AddFace();
			AddVertex(halfX, -halfY, -halfZ, 1, 0, 0, 0, 1);
			AddVertex(halfX, halfY, -halfZ, 1, 0, 0, 1, 1);
			AddVertex(halfX, halfY, halfZ, 1, 0, 0, 1, 0);
			AddVertex(halfX, -halfY, halfZ, 1, 0, 0, 0, 0);
			AddFace();
			// The list is cleared first because BuildMesh runs on each rebuild; without this, each
			// build would append another eight corners.
			SnapPoints.Clear();
			SnapPoints.Add(new Vector3(-halfX, halfY, -halfZ));
			SnapPoints.Add(new Vector3(-halfX, -halfY, -halfZ));
			SnapPoints.Add(new Vector3(-halfX, -halfY, halfZ));
			SnapPoints.Add(new Vector3(-halfX, halfY, halfZ));
			SnapPoints.Add(new Vector3(halfX, -halfY, -halfZ));
			SnapPoints.Add(new Vector3(halfX, halfY, -halfZ));
			SnapPoints.Add(new Vector3(halfX, halfY, halfZ));
			SnapPoints.Add(new Vector3(halfX, -halfY, halfZ));
		}
		#endregion Methods
	}
}
