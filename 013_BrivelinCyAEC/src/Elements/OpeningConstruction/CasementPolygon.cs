/*
 * Polygonal casement whose outline is a rectangle reshaped by four per-corner offsets held in a
 * Quadrangle2. ComputeShape clamps those offsets to the raster size and builds the outline in
 * local coordinates, with the origin at the left-bottom corner. It hands that outline to the
 * ShapePoly together with the raster corners. ComputeGeometry prefers a ready polygon stored in
 * the tag of a single raster cell and otherwise recomputes the shape on the cell corners. Copying,
 * cloning and serialization carry the offsets.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{

	[Serializable()]
	public class CasementPolygon : Casement
	{
		/// <summary>
		/// Corner offsets as GetTranslationPoly places them: p3 bottom-left, p4 bottom-right, p2
		/// top-right, p1 top-left.
		/// </summary>
		private Quadrangle2 translation;
		
		
		/// <summary>
		/// Passed to Poly2.AddPoint for every vertex after the first.
		/// </summary>
		const double maxNormalisedTranslation = 0.001;
		
		
		public CasementPolygon(Construction parentConstruction) : base(parentConstruction)
		{
			this.translation = new Quadrangle2();
			this.shape = new ShapePoly();
		}
		
		
		public CasementPolygon(CasementPolygon source) : base((Casement)source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}
			this.translation = new Quadrangle2(source.translation);
		}

		protected CasementPolygon(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			this.translation = (Quadrangle2)info.GetValue("translation", typeof(Quadrangle2));
		}

		
		public override object Clone()
		{
			return new CasementPolygon(this);
		}

		public override void CopyValuesFrom(Casement source)
		{
			base.CopyValuesFrom(source);
			if (source == this)
			{
				return;
			}
			CasementPolygon src = source as CasementPolygon;
			if (src == null)
			{
				throw new BaseArgumentException("source", "source");
			}
			// A casement without offsets takes its own copy of the source's offsets instead of
			// sharing them.
			if (this.translation == null)
			{
				this.translation = new Quadrangle2(src.translation);
				return;
			}
			this.translation.CopyValuesFrom(src.translation);
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("translation", translation);
		}

		public Quadrangle2 Translation
		{
			get
			{
				return translation;
			}
		}

		

		public override string GetTypeName()
		{
			return ResourceHelper.GetString("Element/ConstructionGallery/OpeningConstruction/ShapePolygon");
		}


		internal protected override void ComputeShape()
		{
			Vector2 rasterLeftBottom	= parent.Raster.GetRasterPoint(nodeLeftBottom);
			Vector2 rasterRightTop		= parent.Raster.GetRasterPoint(nodeRightTop);

			double width	= rasterRightTop.x - rasterLeftBottom.x;
			double height	= rasterRightTop.y - rasterLeftBottom.y;

			// GetTranslationPoly clamps this.translation in place, so the stored offsets keep any
			// reduced values.
			Poly2 poly		= GetTranslationPoly(width, height, this.translation);
			shape.Contour.CopyValuesFrom(poly);
			shape.Compute(rasterLeftBottom, rasterRightTop);
		}

		internal protected override void ComputeGeometry()
		{
			Poly2 polyCell	= null;
			if (SingleCellCasement)
			{
				//Den vordefierten Polygon im Raster holen.
				polyCell = parent.GetRasterCell(nodeLeftBottom.NodeX, nodeLeftBottom.NodeY).Tag as Poly2;
			}

			// When SingleCellCasement is false or the cell tag is not a Poly2, the shape is
			// recomputed from the cell corners.
			if (polyCell != null)
			{
				shape.Contour.CopyValuesFrom(polyCell);
			}
			else
			{
				Vector2 cellLeftBottom	= parent.GetRasterCellPoint(nodeLeftBottom, false);
				Vector2 cellRightTop	= parent.GetRasterCellPoint(nodeRightTop, true);
				
				shape.Compute(cellLeftBottom, cellRightTop);
			}
			
			base.ComputeGeometry();
		}



		private static Poly2 GetTranslationPoly(double width, double height, Quadrangle2 translations)
		{
			// Two offsets sharing an edge are scaled down together when their absolute sum exceeds
			// that edge. For example, width 1.0 with p1.x 0.8 and p2.x -0.6 sums to 1.4, so both
			// are multiplied by 1/1.4, giving 0.571 and -0.429.
			double widthAbs		= Util.Abs(translations.p1.x) + Util.Abs(translations.p2.x);
			if (widthAbs > width)
			{
				translations.p1.x	*= width / widthAbs;
				translations.p2.x	*= width / widthAbs;
			}
			double widthAbs2	= Util.Abs(translations.p3.x) + Util.Abs(translations.p4.x);
			if (widthAbs2 > width)
			{
				translations.p3.x	*= width / widthAbs2;
				translations.p4.x	*= width / widthAbs2;
			}
			double heightAbs	= Util.Abs(translations.p1.y) + Util.Abs(translations.p3.y);
			if (heightAbs > height)
			{
				translations.p1.y	*= height / heightAbs;
				translations.p3.y	*= height / heightAbs;
			}
			double heightAbs2	= Util.Abs(translations.p2.y) + Util.Abs(translations.p4.y);
			if (heightAbs2 > height)
			{
				translations.p2.y	*= height / heightAbs2;
				translations.p4.y	*= height / heightAbs2;
			}

			Poly2 pnts	= new Poly2();
			pnts.Closed	= true;
			// A corner with both offsets non-zero becomes a chamfer of two vertices on the
			// adjacent edges; otherwise the corner vertex is shifted by its offsets. The
			// bottom-left chamfer is split: its bottom point starts the outline here and its side
			// point closes it at the end.
			if (!translations.p3.x.NearZero() && !translations.p3.y.NearZero())
			{
				bool b	= pnts.AddPoint(new Vector2(translations.p3.x, 0.0));
			}
			else
			{
				bool b	= pnts.AddPoint(new Vector2(translations.p3.x, translations.p3.y));
			}
			// Vertices run from bottom-left to bottom-right, then top-right and top-left in the
			// local frame.
			if (!translations.p4.x.NearZero() && !translations.p4.y.NearZero())
			{
				bool b1	= pnts.AddPoint(new Vector2(width + translations.p4.x, 0.0), CasementPolygon.maxNormalisedTranslation);
				bool b2	= pnts.AddPoint(new Vector2(width, translations.p4.y), CasementPolygon.maxNormalisedTranslation);
			}
			else
			{
				bool b	= pnts.AddPoint(new Vector2(width + translations.p4.x, translations.p4.y), CasementPolygon.maxNormalisedTranslation);
			}
			if (!translations.p2.x.NearZero() && !translations.p2.y.NearZero())
			{
				bool b1	= pnts.AddPoint(new Vector2(width, height + translations.p2.y), CasementPolygon.maxNormalisedTranslation);
				bool b2	= pnts.AddPoint(new Vector2(width + translations.p2.x, height), CasementPolygon.maxNormalisedTranslation);
			}
			else
			{
				bool b	= pnts.AddPoint(new Vector2(width + translations.p2.x, height + translations.p2.y), CasementPolygon.maxNormalisedTranslation);
			}
			if (!translations.p1.x.NearZero() && !translations.p1.y.NearZero())
			{
				bool b1	= pnts.AddPoint(new Vector2(translations.p1.x, height), CasementPolygon.maxNormalisedTranslation);
				bool b2	= pnts.AddPoint(new Vector2(0.0, height + translations.p1.y), CasementPolygon.maxNormalisedTranslation);
			}
			else
			{
				bool b	= pnts.AddPoint(new Vector2(translations.p1.x, height + translations.p1.y), CasementPolygon.maxNormalisedTranslation);
			}
			if (!translations.p3.x.NearZero() && !translations.p3.y.NearZero())
			{
				bool b1	= pnts.AddPoint(new Vector2(0.0, translations.p3.y), CasementPolygon.maxNormalisedTranslation);
			}
			return pnts;
		}
	}
}
