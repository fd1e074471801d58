/*
 * Generates a truncated cone along the Z axis, centred on the origin, from a bottom radius, top
 * radius, height, slice and stack counts, and a sweep angle. Equal radii give a cylinder and a
 * zero radius gives a point. Each setter stores its value and calls RebuildMesh(true); SweepAngle
 * first wraps its input into [0, 2π]. BuildMesh emits stacks × slices side quads. It adds two
 * wedge-closing quads per stack when the sweep is short of a full turn. It adds triangle-fan caps
 * at the top and bottom when those radii exceed 0.00001.
 */
using System;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

namespace A
{
	internal class ConeNode : GeneratedGeometryNode
	{
		#region Attributes
		/// <summary>
		/// The defaults describe a cylinder of radius 0.5 and height 1, split into 32 slices around
		/// and 4 stacks along its height, sweeping a full turn.
		/// </summary>
		double bottomRadius = 0.5;
		double topRadius = 0.5;
		double height = 1;
		int slices = 32;
		int stacks = 4;
		double sweepAngle = 2 * Math.PI;
		#endregion Attributes
		
		#region Constructors
		public ConeNode(ISceneNodeFactory factory) : base(factory)
		{
		}
		#endregion Constructors
		
		#region Properties
		public double BottomRadius
		{
			get
			{
				return bottomRadius;
			}
			set
			{
				bottomRadius = value;
				RebuildMesh(true);
			}
		}
		
		public double TopRadius
		{
			get
			{
				return topRadius;
			}
			set
			{
				topRadius = value;
				RebuildMesh(true);
			}
		}
		
		public double Height
		{
			get
			{
				return height;
			}
			set
			{
				height = value;
				RebuildMesh(true);
			}
		}
		
		public int Slices
		{
			get
			{
				return slices;
			}
			set
			{
				slices = value;
				RebuildMesh(true);
			}
		}
		
		public int Stacks
		{
			get
			{
				return stacks;
			}
			set
			{
				stacks = value;
				RebuildMesh(true);
			}
		}
		
		public double SweepAngle
		{
			get
			{
				return sweepAngle;
			}
			set
			{
				// The loops below wrap the angle into [0, 2π]: -π/2 becomes 3π/2, and 5π becomes
				// 3π and then π. Exactly 2π is kept, and BuildMesh treats it as a closed surface.
				sweepAngle = value;
				while(sweepAngle < 0) sweepAngle += 2 * Math.PI;
				while(sweepAngle > 2 * Math.PI) sweepAngle -= 2 * Math.PI;
				RebuildMesh(true);
			}
		}
		#endregion Properties
		
		#region Methods
		public override void CopyFrom(ISceneNode sourceNode, bool cloneMaterials, bool cloneTextures)
		{
			if(!(sourceNode is ConeNode))
				throw new BaseInvalidOperationException(LN.L(241289));
			base.CopyFrom(sourceNode, cloneMaterials, cloneTextures);
			bottomRadius = ((ConeNode)sourceNode).BottomRadius;
			topRadius = ((ConeNode)sourceNode).TopRadius;
			height = ((ConeNode)sourceNode).Height;
			slices = ((ConeNode)sourceNode).Slices;
			stacks = ((ConeNode)sourceNode).Stacks;
			// The source's value already passed through its own setter's wrapping, so copying it
			// into the field needs no second wrap.
			sweepAngle = ((ConeNode)sourceNode).SweepAngle;
			RebuildMesh(true);
		}

		protected override void BuildMesh()
		{
			base.BuildMesh();
			// With the defaults: angleStep is 2π/32, radiusStep is 0, heightStep is 0.25 and
			// normalZ is 0, giving four rings of 32 vertical quads from z = -0.5 to 0.5.
			double angleStep = sweepAngle / slices;
			double radiusStep = (topRadius - bottomRadius) / stacks;
			double heightStep = height / stacks;
			// This Z component is shared by every side normal. It is positive when the top is
			// narrower, tilting normals upward, and zero for a cylinder. The X and Y parts are the
			// sin/cos of each vertex's angle.
			double normalZ = (bottomRadius - topRadius) / height;
			// Side U steps by 1/slices per slice and V by 1/stacks per stack. Both start at 0 and
			// decrease, so side texture coordinates run from 0 down to -1.
			double texUStep = 1.0 / slices;
			double texVStep = 1.0 / stacks;
			double texV = 0;
			double z = -height / 2;
			double radius = bottomRadius;
			for(int i = 0; i < stacks; i++)
			{
				double texU = 0;
				for(int j = 0; j < slices; j++)
				{
					// Angles are measured from the +Y axis towards +X, since X uses sine and Y
					// uses cosine; angle 0 lies at (0, radius).
					double X1 = Math.Sin(j * angleStep);
					double Y1 = Math.Cos(j * angleStep);
					double X2 = Math.Sin((j + 1) * angleStep);
					double Y2 = Math.Cos((j + 1) * angleStep);
					// On a full turn, the last slice's far edge reuses angle 0 exactly instead of
					// slices × angleStep, which can differ by rounding, so the seam's positions
					// match the first slice's.
					if(j == slices - 1 && sweepAngle >= 2 * Math.PI - 0.00001)
					{
						X2 = Math.Sin(0);
						Y2 = Math.Cos(0);
					}
					// Each quad has its lower edge at the current radius and z and its upper edge
					// one stack higher at the next radius, spanning angle j to j + 1.
					AddVertex(X1 * radius, Y1 * radius, z, X1, Y1, normalZ, texU, texV);
					AddVertex(X1 * (radius + radiusStep), Y1 * (radius + radiusStep), z + heightStep, X1, Y1, normalZ, texU, texV - texVStep);
					AddVertex(X2 * (radius + radiusStep), Y2 * (radius + radiusStep), z + heightStep, X2, Y2, normalZ, texU - texUStep, texV - texVStep);
					AddVertex(X2 * radius, Y2 * radius, z, X2, Y2, normalZ, texU - texUStep, texV);
					AddFace();
					texU -= texUStep;
				}

				// For a partial sweep, each stack gets two flat quads closing the wedge: one in
				// the angle-0 plane and one in the sweepAngle plane, running from the axis to the
				// wall. Their texture coordinates are the raw radius and z.
				if(sweepAngle < 2 * Math.PI - 0.00001)
				{
					double X1 = Math.Sin(0);
					double Y1 = Math.Cos(0);
					double X2 = Math.Sin(sweepAngle);
					double Y2 = Math.Cos(sweepAngle);
					double Z1 = z;
					double Z2 = Z1 + heightStep;
					// At angle 0, X1 is 0 and Y1 is 1, so the normal (-Y1, -X1, 0) is (-1, 0, 0).
					AddVertex(X1 * radius, Y1 * radius, Z1, -Y1, -X1, 0, radius, Z1);
					AddVertex(0, 0, Z1, -Y1, -X1, 0, 0, Z1);
					AddVertex(0, 0, Z2, -Y1, -X1, 0, 0, Z2);
					AddVertex(X1 * (radius + radiusStep), Y1 * (radius + radiusStep), Z2, -Y1, -X1, 0, radius + radiusStep, Z2);
					AddFace();
					AddVertex(X2 * (radius + radiusStep), Y2 * (radius + radiusStep), Z2, Y2, -X2, 0, radius + radiusStep, Z2);
					AddVertex(0, 0, Z2, Y2, -X2, 0, 0, Z2);
					AddVertex(0, 0, Z1, Y2, -X2, 0, 0, Z1);
					AddVertex(X2 * radius, Y2 * radius, Z1, Y2, -X2, 0, radius, Z1);
					AddFace();
				}
				
				// Moves to the next ring; after stacks steps the radius equals topRadius and z
				// equals height/2.
				radius = radius + radiusStep;
				texV = texV - texVStep;
				z = z + heightStep;
			}
			// Dessus
			if(topRadius > 0.00001)
			{
				// The top fan is built only when topRadius exceeds 0.00001, so a pointed cone gets
				// no degenerate disc. The order centre, X2, X1 winds counter-clockwise seen from
				// +Z, matching the +Z normal. Texture coordinates come from the positions.
				z = height / 2;
				radius = topRadius;
				for(int j = 0; j < slices; j++)
				{
					double X1 = Math.Sin(j * angleStep);
					double Y1 = Math.Cos(j * angleStep);
					double X2 = Math.Sin((j + 1) * angleStep);
					double Y2 = Math.Cos((j + 1) * angleStep);
					if(j == slices - 1 && sweepAngle >= 2 * Math.PI - 0.00001)
					{
						X2 = Math.Sin(0);
						Y2 = Math.Cos(0);
					}
					AddVertex(0, 0, z, 0, 0, 1, 0, 0);
					AddVertex(X2 * radius, Y2 * radius, z, 0, 0, 1, X2 * radius, -Y2 * radius);
					AddVertex(X1 * radius, Y1 * radius, z, 0, 0, 1, X1 * radius, -Y1 * radius);
					AddFace();
				}
			}
			// Dessous
			if(bottomRadius > 0.00001)
			{
				// The bottom fan is likewise skipped for radii at or below 0.00001. The order X1,
				// X2, centre is the reverse of the top fan, so it winds outward towards -Z.
				z = -height / 2;
				radius = bottomRadius;
				for(int j = 0; j < slices; j++)
				{
					double X1 = Math.Sin(j * angleStep);
					double Y1 = Math.Cos(j * angleStep);
					double X2 = Math.Sin((j + 1) * angleStep);
					double Y2 = Math.Cos((j + 1) * angleStep);
					// Like the side and top, this seam test uses a small tolerance, so the seam
					// snap applies when the sweep is within it of 2π.
					if(j == slices - 1 && sweepAngle >= 2 * Math.PI - 0.00001)
					{
						X2 = Math.Sin(0);
						Y2 = Math.Cos(0);
					}
					AddVertex(X1 * radius, Y1 * radius, z, 0, 0, -1, -X1 * radius, -Y1 * radius);
					AddVertex(X2 * radius, Y2 * radius, z, 0, 0, -1, -X2 * radius, -Y2 * radius);
					AddVertex(0, 0, z, 0, 0, -1, 0, 0);
					AddFace();
				}
			}
		}
		#endregion Methods
	}
}
