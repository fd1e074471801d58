/*
 * Builds a block swept along X whose YZ outline runs from (widthY, depth) to (0, height − depth)
 * through two points set on either side of (widthY/2, height/2). CreateSolid reads length, width,
 * height and depth by position and derives those two points from the angle of width against height
 * minus depth. It draws eight outline points at x = −length/2, sweeps them through the full length
 * and applies the global matrix. Zero input or any exception yields false.
 */
using System;
using System.Runtime.Serialization;
using C = Brivelin.CyCore;
using NC = Brivelin.CyNcStruct;
using M = Brivelin.CyMath;
using Solid = Brivelin.CySolid.Solid;

namespace Brivelin.AECPlus.NcStruct.Solids {
	[Serializable()]
	public class SolidScarfJoint : NC.NcBaseSolid {
		//---------------------------------------------------------------------------
		public SolidScarfJoint(NC.NcBaseNode parent) : base(parent) {
		}
		//---------------------------------------------------------------------------
		public SolidScarfJoint(NC.NcBaseNode parent, string name,
				string lenX, string widthY, string heightZ, string depth) : base(parent) {
			Name = name;
			Parameter.SetCapacity(4);
			int iIdx0 = Parameter.Add(new NC.NcPara(A.SL.L(199092), 0.0, lenX));
			int iIdx1 = Parameter.Add(new NC.NcPara(A.SL.L(199125), 0.0, widthY));
			int iIdx2 = Parameter.Add(new NC.NcPara(A.SL.L(199130), 0.0, heightZ));
			int iIdx3 = Parameter.Add(new NC.NcPara(A.SL.L(199140), 0.0, depth));
		}
		//---------------------------------------------------------------------------
		protected SolidScarfJoint(SerializationInfo info, StreamingContext context)
		 : base(info, context) {
		}
		//---------------------------------------------------------------------------
		public override NC.NcBaseObj Clone(object parentObj) {
			SolidScarfJoint clone = new SolidScarfJoint(parentObj as NC.NcBaseNode);
			clone.Copy(this);
			return clone;
		}
		//---------------------------------------------------------------------------
		public override bool CreateSolid(M.Matrix34 globMatrix) {
			try {
				double dLenX = Parameter[0].mVal.dVal;
				double dLenY = Parameter[1].mVal.dVal;
				double dHeightZ = Parameter[2].mVal.dVal;
				double dhC = Parameter[3].mVal.dVal;
				// Each of the four dimensions must be non-zero within 1e-8, or no solid is
				// created.
				if (M.Util.Abs(dLenX) < 1e-08) {
					return false;
				}
				if (M.Util.Abs(dLenY) < 1e-08) {
					return false;
				}
				if (M.Util.Abs(dHeightZ) < 1e-08) {
					return false;
				}
				if (M.Util.Abs(dhC) < 1e-08) {
					return false;
				}
				//---
				double dYY = 1;
				dLenX = dLenX * 0.5 * dYY;
				dLenY = dLenY * dYY;
				dHeightZ = dHeightZ * dYY;

				double fro = 0.0;
				if (Math.Abs(dHeightZ - dhC) < 1e-08 &&
					Math.Abs(dLenY) < 0.00001) {
					return false;
				}
				// Example: width 10, height 20 and depth 10 give fat = atan2(10, 10) = 45° and fro
				// = a = 0.5·10·0.5 = 2.5, so the middle points are (7.5, 12.5) and (2.5, 7.5).
				// When height equals depth, atan2 gives 90°, both offsets stay 0 and the two
				// middle points coincide at (widthY/2, height/2).
				double fat = Math.Atan2(dLenY, dHeightZ - dhC);
				if (Math.Abs(Math.Abs(fat) - Math.PI / 2) > 0.00001) {
					fro = 0.5 * dhC * Math.Cos(fat) * Math.Sin(fat);
				}
				double a = 0.0;
				if (Math.Abs(Math.Abs(fat) - Math.PI / 2) > 0.00001) {
					a = 0.5 * dhC * Math.Sin(fat) * Math.Sin(fat);
				}
				// dz, half the length, also sets the outer extent in Y and Z: the far corners sit
				// at y = −dz and the lower and upper edges at z = ±dz, so the block around the cut
				// grows with the length parameter.
				double dz = dLenX;
				M.Geo3D.Poly3 polyTop = new M.Geo3D.Poly3();
				int id0 = polyTop.Points.Add(new M.Vector3(-dLenX, dLenY, -dz));
				int id1 = polyTop.Points.Add(new M.Vector3(-dLenX, dLenY, dhC));
				int id2 = polyTop.Points.Add(new M.Vector3(-dLenX, 0.5 * dLenY + fro, 0.5 * dHeightZ + a));
				int id3 = polyTop.Points.Add(new M.Vector3(-dLenX, 0.5 * dLenY - fro, 0.5 * dHeightZ - a));
				int id4 = polyTop.Points.Add(new M.Vector3(-dLenX, 0.0, dHeightZ - dhC));
				int id5 = polyTop.Points.Add(new M.Vector3(-dLenX, 0.0, dz));
				int id6 = polyTop.Points.Add(new M.Vector3(-dLenX, -dz, dz));
				int id7 = polyTop.Points.Add(new M.Vector3(-dLenX, -dz, -dz));

				// The outline lies at x = −length/2 and is swept by the full length along +X
				// before globMatrix places it.
				M.Vector3 v2 = new M.Vector3(2 * dLenX, 0.0, 0.0);
				Solid sld = new Solid();
				sld.Sweep(polyTop, v2, MaterialID, MaterialID, MaterialID);
				sld.Transform(new M.Matrix4(globMatrix));
				mSolid = new NC.Solids.SolidObj(globMatrix, this, sld);
				return true;
			}
			catch (Exception e) {
				return false;
			}
		}
	};
}
