/*
 * Builds a swept solid whose cross-section is bounded on one side by a cubic curve fitted through
 * the profile parameters. CreateSolid reads the eight numeric parameters by position, samples the
 * curve at evenly spaced points running toward −X, and closes the outline with straight edges. It
 * then sweeps the outline through the full Z length and places it with the given global matrix.
 * The result is stored in mSolid, and false is returned for zero-sized input or any exception.
 */
using System;
using System.Runtime.Serialization;
using C = Brivelin.CyCore;
using NC = Brivelin.CyNcStruct;
using M = Brivelin.CyMath;
using M2 = Brivelin.CyMath.Geo2D;
using Solid = Brivelin.CySolid.Solid;

namespace Brivelin.AECPlus.NcStruct.Solids {
	[Serializable()]
	public class SolidComplexProfile : NC.NcBaseSolid {
		//---------------------------------------------------------------------------
		public SolidComplexProfile(NC.NcBaseNode parent) : base(parent) {
		}
		//---------------------------------------------------------------------------
		public SolidComplexProfile(NC.NcBaseNode parent, string name, string lenZ, string lenProfil, string TieEnde, string MinTie, string MaxTie, string TieAnf, string Wi, string cntSeg) : base(parent) {
			// The order of the Add calls fixes the indices CreateSolid reads back: lenZ 0,
			// lenProfil 1, TieEnde 2, MinTie 3, MaxTie 4, TieAnf 5, Wi 6, cntSeg 7.
			Name = name;
			Parameter.SetCapacity(7);
			int iIdx0 = Parameter.Add(new NC.NcPara(A.SL.L(199046), 0.0, lenZ));
			int iIdx1 = Parameter.Add(new NC.NcPara(A.SL.L(199051), 0.0, lenProfil));
			int iIdx2 = Parameter.Add(new NC.NcPara(A.SL.L(199056), 0.0, TieEnde));
			int iIdx3 = Parameter.Add(new NC.NcPara(A.SL.L(199061), 0.0, MinTie));
			int iIdx4 = Parameter.Add(new NC.NcPara(A.SL.L(199070), 0.0, MaxTie));
			int iIdx5 = Parameter.Add(new NC.NcPara(A.SL.L(199079), 0.0, TieAnf));
			int iIdx6 = Parameter.Add(new NC.NcPara(A.SL.L(199084), 0.0, Wi));
			int iIdx7 = Parameter.Add(new NC.NcPara(A.SL.L(199089), 0.0, cntSeg));
		}
		//---------------------------------------------------------------------------
		protected SolidComplexProfile(SerializationInfo info, StreamingContext context) : base(info, context) {
		}
		//---------------------------------------------------------------------------
		public override NC.NcBaseObj Clone(object parentObj) {
			// The parent argument is cast with as, so an object that is not a node gives a null
			// parent; Copy then transfers this object's state.
			SolidComplexProfile clone = new SolidComplexProfile(parentObj as NC.NcBaseNode);
			clone.Copy(this);
			return (NC.NcBaseObj)clone;
		}
		//---------------------------------------------------------------------------
		public override bool CreateSolid(M.Matrix34 globMatrix) {
			try {
				// Half of the first parameter: the outline sits at z = −dB and is swept by 2·dB,
				// so the solid spans the full value centred on z = 0.
				double dB = Parameter[0].mVal.dVal / 2;
				double dHB = Parameter[1].mVal.dVal;
				double dD = Parameter[2].mVal.dVal;
				double dAlpha = Parameter[3].mVal.dVal;
				double dBeta = Parameter[4].mVal.dVal;
				double dGamma = Parameter[5].mVal.dVal;
				double dW = Parameter[6].mVal.dVal;
				int iSegs = (int)Parameter[7].mVal.dVal;

				// A zero half-length, profile length or index-4 value stops creation; a zero
				// profile length would also make every interpolation denominator below zero.
				if (M.Util.Abs(dB) < 1e-08) {
					return false;
				}
				if (M.Util.Abs(dHB) < 1e-08) {
					return false;
				}
				if (M.Util.Abs(dBeta) < 1e-08) {
					return false;
				}
				// An angle over 180 is reduced once by 180, so 270 becomes 90.
				if (dW > 180.0) {
					dW -= 180;
				}
				double dWRad = M.Util.DegreesToRadians(dW);
				// The count is truncated from the double, so 4.9 counts as 4, and anything below
				// four is raised to four.
				if (iSegs < 4) {
					iSegs = 4;
				}
				//----fx, Seg1
				double fx1 = dHB / 4.0;
				//----fx, Seg2
				double fx2 = dHB / 4.0 * 3;
				//----fx, Seg3
				double fx3 = dHB;

				double s1, s2, s3;
				s1 = 0.0;
				s2 = 0.0;
				s3 = 0.0;

				double y00, y03, y33, fx;

				//----Segment length
				double fSegLen = dHB / iSegs;
				y03 = dBeta - dGamma;
				y00 = dAlpha - dGamma;
				y33 = dD - dGamma;
				M.Vector2 oKonturLinie = new M.Vector2();

				// This is the x offset of the first corner at y = dB: 45 degrees gives tan(135°) =
				// −1 and fz = −dB, and 90 degrees gives a value near zero.
				double fz = dB / Math.Tan(Math.PI - dWRad);

				M.Geo3D.Poly3 poly1 = new M.Geo3D.Poly3();
				int id11 = poly1.Points.Add(new M.Vector3(fz, dB, -dB));
				int id12 = poly1.Points.Add(new M.Vector3(0, 0, -dB));
				// s1, s2 and s3 are cubic Lagrange weights for nodes fx1, fx2 and fx3, with a
				// fourth node at x = 0 whose value is 0. fx therefore traces the cubic through (0,
				// 0), (dHB/4, y03), (3·dHB/4, y00) and (dHB, y33). Example with dHB 100 and four
				// segments: samples fall at 25, 50, 75 and 100; at 25 the weights are 1, 0, 0, so
				// fx equals y03.
				for (int i = 0; i < iSegs; i++) {
					s1 = ((fSegLen - 0) * (fSegLen - fx2) * (fSegLen - fx3)) / ((fx1 - 0) * (fx1 - fx2) * (fx1 - fx3));
					s2 = ((fSegLen - 0) * (fSegLen - fx1) * (fSegLen - fx3)) / ((fx2 - 0) * (fx2 - fx1) * (fx2 - fx3));
					s3 = ((fSegLen - 0) * (fSegLen - fx1) * (fSegLen - fx2)) / ((fx3 - 0) * (fx3 - fx1) * (fx3 - fx2));

					fx = y03 * s1 + y00 * s2 + y33 * s3;
					int idx = poly1.Points.Add(new M.Vector3(-fSegLen, fx, -dB));
					// Keeps the second-to-last sample (75 in the example) so the final chord up to
					// (dHB, y33) can give the end angle.
					if (i == iSegs - 2) {
						oKonturLinie = new M.Vector2(fSegLen, fx);
					}
					fSegLen += dHB / iSegs;
				}
				// fratAlpha is the angle of that last chord. Taking dB over the tangent of its
				// complement gives fSegLen = dB·tan(fratAlpha), the extra run in −X for the next
				// corner.
				double fratAlpha = Math.Atan((dD - dGamma - oKonturLinie.y) / (dHB - oKonturLinie.x));
				double fsigAlpha = Math.PI / 2 - fratAlpha;

				//---ZETA HB-fZ+ds
				fSegLen = dB / Math.Tan(fsigAlpha);
				// Three straight edges follow the curve: to (−dHB − fSegLen, y33 − dB), across to
				// x = dB, and down to (dB, dB).
				int id21 = poly1.Points.Add(new M.Vector3(-dHB - fSegLen, dD - dGamma - dB, -dB));
				int id22 = poly1.Points.Add(new M.Vector3(dB, dD - dGamma - dB, -dB));
				int id23 = poly1.Points.Add(new M.Vector3(dB, dB, -dB));

				M.Vector3 v2 = new M.Vector3(0, 0, 2 * dB);

				Solid sld = new Solid();
				// Sweeps the XY outline along +Z by the full first parameter, then moves it with
				// globMatrix; SolidObj keeps globMatrix alongside the solid.
				sld.Sweep(poly1, v2, MaterialID, MaterialID, MaterialID);
				sld.Transform(new M.Matrix4(globMatrix));
				mSolid = new NC.Solids.SolidObj(globMatrix, this, sld);
				return true;
			} catch (Exception e) {
				// Any exception during the geometry work is reported only as false.
				return false;
			}
		}
	}
}
