/*
 * Arched casement that keeps two arch rises in its own fields and mirrors them into a ShapeArch
 * held in the inherited shape field. ComputeShape lays the arch out on raster points and adds the
 * side distances from the optional outside nodes. It then reads back the rises the shape settled
 * on. ComputeGeometry lays the arch out again on raster cell points with the rises scaled for a
 * moment, then restores them. Copying, cloning and serialization carry the two rises, while the
 * arch type lives only in the shape.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{

	[Serializable()]
	public class CasementArch : Casement
	{
		/// <summary>
		/// Rise of the upper arch in raster units; the setter and ComputeShape keep it equal to
		/// ShapeArch.ArchRiseTop.
		/// </summary>
		private double archRiseTop;
		private double archRiseBottom;


		public CasementArch(Construction parentConstruction, ArchType archType) : this(parentConstruction, archType, null)
		{
		}

		/// <summary>
		/// Lets a subclass supply its own ShapeArch; with null a default ShapeArch is created, and
		/// both rises start at zero.
		/// </summary>
		protected CasementArch(Construction parentConstruction, ArchType archType, ShapeArch shape) : base(parentConstruction)
		{
			if (shape == null)
			{
                this.shape = new ShapeArch();
			}
			else
			{
                this.shape = shape;
			}
			this.ShapeArch.Type = archType;

			this.archRiseTop = 0.0;
			this.archRiseBottom = 0.0;
		}


		public CasementArch(CasementArch source)
			: base((Casement)source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}

			this.archRiseTop = source.archRiseTop;
			this.archRiseBottom = source.archRiseBottom;
		}

		protected CasementArch(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			this.archRiseTop = info.GetDouble("archRiseTop");
			this.archRiseBottom = info.GetDouble("archRiseBottom");
		}


		public override object Clone()
		{
			return new CasementArch(this);
		}

		public override void CopyValuesFrom(Casement source)
		{
			base.CopyValuesFrom(source);
			if (source == this)
			{
				return;
			}
			// Any other casement type is rejected here, after the base values have already been
			// copied.
			CasementArch src = source as CasementArch;
			if (src == null)
			{
				throw new BaseArgumentException("source", "source");
			}
			this.archRiseTop = src.archRiseTop;
			this.archRiseBottom = src.archRiseBottom;
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("archRiseTop", this.archRiseTop);
			info.AddValue("archRiseBottom", this.archRiseBottom);
		}

		public ArchType ArchType
		{
			get
			{
				return this.ShapeArch.Type;
			}
			set
			{
				this.ShapeArch.Type = value;
			}
		}
		public double ArchRiseTop
		{
			get
			{
				return this.archRiseTop;
			}
			set
			{
				this.archRiseTop = value;
				this.ShapeArch.ArchRiseTop = this.archRiseTop;
			}
		}
		public double ArchRiseBottom
		{
			get
			{
				return this.archRiseBottom;
			}
			set
			{
				this.archRiseBottom = value;
				this.ShapeArch.ArchRiseBottom = this.archRiseBottom;
			}
		}

		private ShapeArch ShapeArch
		{
			get
			{
				// Yields null when shape is not a ShapeArch, so every member using it relies on a
				// constructor having set one.
				return this.shape as ShapeArch;
			}
		}

		public override string GetTypeName()
		{
			// Only the inverted point arch has its own label; every other arch type gets the
			// normal arch label.
			if (this.ArchType == ArchType.InvertedPointArch)
			{
				return ResourceHelper.GetString("Element/ConstructionGallery/OpeningConstruction/ShapeInvertedPointArch");
			}
			return ResourceHelper.GetString("Element/ConstructionGallery/OpeningConstruction/ShapeNormalArch");
		}


		internal protected override void ComputeShape()
		{
			Vector2 rasterLeftBottom	= parent.Raster.GetRasterPoint(nodeLeftBottom);
			Vector2 rasterRightTop		= parent.Raster.GetRasterPoint(nodeRightTop);
			if (nodeLeftOutside != null)
			{
				Vector2 rasterOutside	= parent.Raster.GetRasterPoint(nodeLeftOutside);
				// Distance from the outer left node to the left casement edge, set only when such
				// a node exists.
				this.ShapeArch.DistanceLeft	= rasterLeftBottom.x - rasterOutside.x;
			}
			if (this.nodeRightOutside != null)
			{
				Vector2 rasterOutside	= parent.Raster.GetRasterPoint(nodeRightOutside);
				this.ShapeArch.DistanceRight	= rasterOutside.x - rasterRightTop.x;
			}
			this.shape.Compute(rasterLeftBottom, rasterRightTop);

			// The shape may adjust the rises while computing, so the fields take its final values.
			archRiseTop		= this.ShapeArch.ArchRiseTop;
			archRiseBottom	= this.ShapeArch.ArchRiseBottom;
		}
        
		internal protected override void ComputeGeometry()
		{
			double baseHeight			= this.GetRasterHeight();

			Vector2 cellLeftBottom		= parent.GetRasterCellPoint(this.nodeLeftBottom, false);
			Vector2 cellRightTop		= parent.GetRasterCellPoint(this.nodeRightTop, true);

			// Scales both rises by cell height over raster height while the shape is computed on
			// the cell points. For example, rise 0.3 with raster height 1.0 and cell height 0.9
			// gives 0.27.
			ShapeArch.ArchRiseTop			*= (cellRightTop.y - cellLeftBottom.y) / baseHeight;
			ShapeArch.ArchRiseBottom		*= (cellRightTop.y - cellLeftBottom.y) / baseHeight;

			this.shape.Compute(cellLeftBottom, cellRightTop);

			// Restores the raster-based rises so a later ComputeShape or property read sees the
			// unscaled values.
			ShapeArch.ArchRiseTop			= this.archRiseTop;
			ShapeArch.ArchRiseBottom		= this.archRiseBottom;

			base.ComputeGeometry();
		}
	}
}
