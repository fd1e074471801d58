using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	/// <summary>
	/// Represents the <see cref="Casement"/> with a rectangular shape.
	/// </summary>
	[Serializable]
	public class CasementRectangle : Casement
	{
		#region Constructor

		/// <summary>
		/// Creates a new instance of <see cref="CasementRectangle"/>.
		/// </summary>
		/// <param name="parentConstruction">The <see cref="Construction"/>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Thrown if the <paramref name="parentConstruction"/> is null.
		/// </exception>
		public CasementRectangle(Construction parentConstruction)
			: base(parentConstruction)
		{
			shape = new ShapeRect();
		}

		/// <summary>
		/// Creates a new instance of <see cref="CasementRectangle"/> as a copy
		/// of an existing one.
		/// </summary>
		/// <param name="source">The source element to copy.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Thrown if the <paramref name="source"/> is null.
		/// </exception>
		public CasementRectangle(CasementRectangle source)
			: base(source)
		{
			// The base constructor has already thrown for a null source, so this check is never
			// reached.
			if (source == null)
				throw new BaseArgumentNullException("source");
		}

		#endregion Constructor

		#region Serialization

		/// <summary>
		/// Initializes a new instance of the <see cref="CasementRectangle"/> class.
		/// Used to SerializationInfo.
		/// </summary>
		protected CasementRectangle(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{
		}

		#endregion Serialization

		#region Interface

		/// <summary>
		/// Performs a deep copy of the object
		/// </summary>
		/// <returns>The new object</returns>
		public override object Clone()
		{
			return new CasementRectangle(this);
		}

		/// <summary>
		/// Gets the type name of the object
		/// </summary>
		public override string GetTypeName()
		{
			return ResourceHelper.GetString("TYP_CasementRectangle");
		}

		/// <summary>
		/// Do the actual shape computation.
		/// </summary>
		protected internal override void ComputeShape()
		{
			// Raster points give the nominal outline of the shape, taken directly at the node
			// positions.
			Vector2 leftBottom = parent.Raster.GetRasterPoint(nodeLeftBottom);
			Vector2 rightTop = parent.Raster.GetRasterPoint(nodeRightTop);
			shape.Compute(leftBottom, rightTop);
		}

		/// <summary>
		/// This compute method is used to compute the element geometry.
		/// This means the initial profile shape and the contour of this profile will be computed.
		/// </summary>
		protected internal override void ComputeGeometry()
		{
			// Cell points are used here instead of raw raster points; the false and true flags
			// choose the bottom-left and top-right sides of the cell, so the geometry fits within
			// the grid cells.
			Vector2 leftBottom = parent.GetRasterCellPoint(nodeLeftBottom, false);
			Vector2 rightTop = parent.GetRasterCellPoint(nodeRightTop, true);
			shape.Compute(leftBottom, rightTop);
			// The shape has to be set before the base geometry computation, which builds on it.
			base.ComputeGeometry();
		}

		#endregion Interface
	}
}
