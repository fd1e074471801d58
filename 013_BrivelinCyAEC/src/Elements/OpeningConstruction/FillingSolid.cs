/*
 * Solid panel filling whose shape is a ShapePoly. CreateSolids sweeps the contour through the
 * filling depth, centred within the parent casement's profile depth. It produces one solid, or two
 * half-depth solids when the inside and outside materials differ, and then appends the bar solids.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	[Serializable()]
	public class FillingSolid : Filling
	{
		public FillingSolid(Casement parentCasement) : base(parentCasement)
		{
			this.shape = new ShapePoly();
		}
		public FillingSolid(FillingSolid source) : base(source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}
		}
		
		protected FillingSolid(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}



		public override object Clone()
		{
			return new FillingSolid(this);
		}

		public override void CopyValuesFrom(Filling source)
		{
			base.CopyValuesFrom(source);
			if (source == this)
			{
				return;
			}
			// Checked after the base copy, so a mismatching source has already overwritten the
			// shared values when this throws.
			if (!(source is FillingSolid))
			{
				throw new BaseArgumentException("source", "source");
			}
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}



		public override void CreateSolids(SolidCollList solids)
		{
			if (solids == null)
			{
				throw new BaseArgumentNullException("solids");
			}
			// A missing or empty shape adds nothing, bars included.
			if (this.shape == null || this.shape.IsEmpty)
			{
				return;
			}
			Poly2 poly2 = this.shape.Contour;
            poly2.Winding = Util.WindingRule.Clockwise;
			Poly3 poly3 = poly2.Raise(Util.AxisType.Y, Plane.planeXZ);
			
			// Centres the filling in the profile: profile depth 0.07, filling depth 0.01 and
			// offset 0 give 0.03, so the filling spans 0.03 to 0.04 along Y.
			double offsetZ = this.parent.DepthOffset + 0.5 * this.parent.Profile.Depth - 0.5 * this.depth;
			if (this.matIndexInside != this.matIndexOutside)
			{
				// Each half is 0.5·depth thick; the inside half starts at offsetZ and the outside
				// half starts right after it.
				Solid insideSolid = new Solid();
				insideSolid.Sweep(poly3, Vector3.unitY * (0.5 * this.depth), this.matIndexInside, this.matIndexInside, this.matIndexInside);
				insideSolid.Translate(0.0, offsetZ, 0.0);
				insideSolid.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(poly3.Points[0], poly3.Points[1]);
				int j0 = solids.Add(insideSolid);
				
				Solid outsideSolid = new Solid();
				outsideSolid.Sweep(poly3, Vector3.unitY * (0.5 * this.depth), this.matIndexOutside, this.matIndexOutside, this.matIndexOutside);
				outsideSolid.Translate(0.0, offsetZ + 0.5 * this.depth, 0.0);
				outsideSolid.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(poly3.Points[0], poly3.Points[1]);
				int j1 = solids.Add(outsideSolid);
			}
			else
			{
				Solid solid = new Solid();
				solid.Sweep(poly3, Vector3.unitY * this.depth, this.matIndexOutside, this.matIndexOutside, this.matIndexOutside);
				solid.Translate(0.0, offsetZ, 0.0);
				solid.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(poly3.Points[0], poly3.Points[1]);
				solids.Add(solid);
				
			}
			if (barArrangement != null)
			{
				barArrangement.CreateSolids(solids);
			}
		}
	}
}
