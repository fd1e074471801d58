/*
 * Circular casement whose ShapeCircle is computed twice from the casement's corner nodes.
 * ComputeShape fits it to the raster points, and ComputeGeometry fits it to the raster cell points
 * before the base geometry step. It adds no fields, so copying and serialization are left to
 * Casement.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{

	[Serializable()]
	public class CasementCircle : Casement
	{

		public CasementCircle(Construction parentConstruction) : base(parentConstruction)
		{
			this.shape = new ShapeCircle();
		}


		public CasementCircle(CasementCircle source) : base((Casement)source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}
		}

		protected CasementCircle(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
		
		public override object Clone()
		{
			return new CasementCircle(this);
		}

		

		public override string GetTypeName()
		{
			return ResourceHelper.GetString("Element/ConstructionGallery/OpeningConstruction/ShapeCircle");
		}


		internal protected override void ComputeShape()
		{
			Vector2 rasterLeftBottom	= parent.Raster.GetRasterPoint(nodeLeftBottom);
			Vector2 rasterRightTop		= parent.Raster.GetRasterPoint(nodeRightTop);

			shape.Compute(rasterLeftBottom, rasterRightTop);
		}

		internal protected override void ComputeGeometry()
		{
			// Cell corners are used here instead of raster points, with the same false and true
			// flags as the other casements' ComputeGeometry.
			Vector2 cellLeftBottom		= parent.GetRasterCellPoint(nodeLeftBottom, false);
			Vector2 cellRightTop		= parent.GetRasterCellPoint(nodeRightTop, true);

			shape.Compute(cellLeftBottom, cellRightTop);

			base.ComputeGeometry();
		}

	}
}
