/*
 * Builds a prism along X whose cross-section in the YZ plane is a parallelogram: two horizontal
 * edges at ±height/2 joined by sides inclined at the given angle. CreateSolid reads length, width,
 * height and angle by position, draws the outline at x = −length/2, sweeps it through the full
 * length and applies the global matrix. It returns false on zero input or any exception.
 */
using System;
using System.Runtime.Serialization;
using C = Brivelin.CyCore;
using NC = Brivelin.CyNcStruct;
using M = Brivelin.CyMath;
using Solid = Brivelin.CySolid.Solid;

namespace Brivelin.AECPlus.NcStruct.Solids
{
	[Serializable()]
	public class SolidParallelo : NC.NcBaseSolid
	{
		//---------------------------------------------------------------------------
		public SolidParallelo(NC.NcBaseNode parent) : base(parent)
		{
		}
		//---------------------------------------------------------------------------
		public SolidParallelo(NC.NcBaseNode parent, string name,
       string lenX, string widthY, string heightZ, string angle) : base(parent)
		{
			Name = name;
			Parameter.SetCapacity(4);
			int iIdx0 = Parameter.Add(new NC.NcPara(A.SL.L(199092), 0.0, lenX));
			int iIdx1 = Parameter.Add(new NC.NcPara(A.SL.L(199125), 0.0, widthY));
			int iIdx2 = Parameter.Add(new NC.NcPara(A.SL.L(199130), 0.0, heightZ));
			int iIdx3 = Parameter.Add(new NC.NcPara(A.SL.L(199135), 0.0, angle));
		}
		//---------------------------------------------------------------------------
		protected SolidParallelo(SerializationInfo info, StreamingContext context)
       : base(info, context)
		{
		}
		//---------------------------------------------------------------------------
		public override NC.NcBaseObj Clone(object parentObj)
		{
			SolidParallelo clone = new SolidParallelo(parentObj as NC.NcBaseNode);
			clone.Copy(this);
			return clone;
		}
		//---------------------------------------------------------------------------
		public override bool CreateSolid(M.Matrix34 globMatrix)
		{
			try
			{
				double dLenX = Parameter[0].mVal.dVal;
				double dLenY = Parameter[1].mVal.dVal;
				double dHeightZ = Parameter[2].mVal.dVal;
				double dAlpha = Parameter[3].mVal.dVal;
				if (M.Util.Abs(dLenX) < 1e-08)
				{
					return false;
				}
				if (M.Util.Abs(dLenY) < 1e-08)
				{
					return false;
				}
				if (M.Util.Abs(dHeightZ) < 1e-08)
				{
					return false;
				}
				if (M.Util.Abs(dAlpha) < 1e-08)
				{
					return false;
				}
				// An angle over 180 loses 180 once, so 210 is treated as 30 and 270 as 90.
				if (dAlpha > 180.0)
				{
					dAlpha -= 180;
				}
				double dAlphaRad = M.Util.DegreesToRadians(dAlpha);
				double c = 0.0;
				// c is half the horizontal run of a sloped side over the full height, and fro is
				// the horizontal width that keeps the perpendicular distance between the sides
				// equal to widthY. Example: angle 30, height 10 and width 5 give c ≈ 8.66 and fro
				// = 5 / 0.5 = 10. At exactly 90 degrees both divisions are skipped, leaving c = 0
				// and fro = widthY, a rectangle.
				if (M.Util.Abs(M.Util.Abs(dAlpha) - 90.0) > 1e-08)
				{
					c = dHeightZ / M.Util.Tan(dAlphaRad) * 0.5;
				}
				double fro = dLenY;
				if (M.Util.Abs(M.Util.Abs(dAlpha) - 90.0) > 1e-08)
				{
					fro = dLenY / M.Util.Sin(dAlphaRad);
				}

				dLenX *= 0.5;
				dHeightZ *= 0.5;

				M.Geo3D.Poly3 poly = new M.Geo3D.Poly3();
				// At z = −height/2 the edge runs from y = −c to −c + fro, and at z = +height/2
				// from c to c + fro.
				int id0 = poly.Points.Add(new M.Vector3(-dLenX, -c + fro, -dHeightZ));
				int id1 = poly.Points.Add(new M.Vector3(-dLenX, c + fro, dHeightZ));
				int id2 = poly.Points.Add(new M.Vector3(-dLenX, c, dHeightZ));
				int id3 = poly.Points.Add(new M.Vector3(-dLenX, -c, -dHeightZ));

				// The outline is swept along +X by the full length, so the prism spans −length/2
				// to +length/2.
				M.Vector3 v = new M.Vector3(2 * dLenX, 0.0, 0.0);
				Solid sld = new Solid();
				sld.Sweep(poly, v, MaterialID, MaterialID, MaterialID);
				// Transformation on globMatrix
				sld.Transform(new M.Matrix4(globMatrix));
				mSolid = new NC.Solids.SolidObj(globMatrix, this, sld);
				return true;
			}
			catch (Exception e)
			{
				return false;
			}
		}
	};
}
