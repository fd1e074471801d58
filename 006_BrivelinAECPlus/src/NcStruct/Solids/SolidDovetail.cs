/*
 * Builds a dovetail- or slot-shaped solid by lofting between two flat contours, each made of two
 * straight flanks closed by a rounded end, or a flat one with fewer than three segments.
 * GetKonturPoints fills a point array for one contour. CreateSolid calls it twice: with the first
 * radius for the bottom face at z = −height/2, and with the second radius and an adjusted length
 * for the top face at z = +height/2. It joins matching points with four-sided side faces and can
 * union a rectangular block extending the open end along −X. The solid is shifted by half the
 * length in X before the global matrix is applied.
 */
using System;
using System.Runtime.Serialization;
using C = Brivelin.CyCore;
using NC = Brivelin.CyNcStruct;
using M = Brivelin.CyMath;
using M2 = Brivelin.CyMath.Geo2D;

using Solid = Brivelin.CySolid.Solid;

namespace Brivelin.AECPlus.NcStruct.Solids
{
	[Serializable()]
	public class SolidDovetail : NC.NcBaseSolid
	{
		//---------------------------------------------------------------------------
		public SolidDovetail(NC.NcBaseNode parent) : base(parent)
		{
		}
		//---------------------------------------------------------------------------
		public SolidDovetail(NC.NcBaseNode parent, string name,
    string lenX, string radius1, string radius2,
    string cone, string depth, string cntSegs, string addLen) : base(parent)
		{
			// The order of the Add calls fixes the indices CreateSolid reads: length 0, the two
			// radii 1 and 2, cone angle 3, depth 4, segment count 5, extra length 6.
			Name = name;
			Parameter.SetCapacity(7);
			int iIdx0 = Parameter.Add(new NC.NcPara(A.SL.L(199092), 0.0, lenX));
			int iIdx1 = Parameter.Add(new NC.NcPara(A.SL.L(199097), 0.0, radius1));
			int iIdx2 = Parameter.Add(new NC.NcPara(A.SL.L(199102), 0.0, radius2));
			int iIdx3 = Parameter.Add(new NC.NcPara(A.SL.L(199107), 0.0, cone));
			int iIdx4 = Parameter.Add(new NC.NcPara(A.SL.L(1422), 0.0, depth));
			int iIdx5 = Parameter.Add(new NC.NcPara(A.SL.L(199089), 0.0, cntSegs));
			int iIdx6 = Parameter.Add(new NC.NcPara(A.SL.L(199112), 0.0, addLen));
		}

		//---------------------------------------------------------------------------
		public SolidDovetail(NC.NcBaseNode parent, string name,
				string lenX, string radius1, string radius2,
				string cone, string depth, string cntSegs, string addLen, string addWidth) : base(parent)
		{
			// This is the seven-parameter form plus addWidth at index 7. CreateSolid reads
			// addWidth only when more than seven parameters exist and otherwise uses 0.
			Name = name;
			Parameter.SetCapacity(8);
			int iIdx1 = Parameter.Add(new NC.NcPara(A.SL.L(199092), 0.0, lenX));
			int iIdx2 = Parameter.Add(new NC.NcPara(A.SL.L(199097), 0.0, radius1));
			int iIdx3 = Parameter.Add(new NC.NcPara(A.SL.L(199102), 0.0, radius2));
			int iIdx4 = Parameter.Add(new NC.NcPara(A.SL.L(199107), 0.0, cone));
			int iIdx5 = Parameter.Add(new NC.NcPara(A.SL.L(1422), 0.0, depth));
			int iIdx6 = Parameter.Add(new NC.NcPara(A.SL.L(199089), 0.0, cntSegs));
			int iIdx7 = Parameter.Add(new NC.NcPara(A.SL.L(199112), 0.0, addLen));
			int iIdx8 = Parameter.Add(new NC.NcPara(A.SL.L(199117), 0.0, addWidth));
		}
		//---------------------------------------------------------------------------
		public SolidDovetail(NC.NcBaseNode parent, string name,
       string lenX, string radius1, string radius2,
       string cone, string depth, string cntSegs) : base(parent)
		{
			Name = name;
			Parameter.SetCapacity(7);
			int iIdx0 = Parameter.Add(new NC.NcPara(A.SL.L(199092), 0.0, lenX));
			int iIdx1 = Parameter.Add(new NC.NcPara(A.SL.L(199097), 0.0, radius1));
			int iIdx2 = Parameter.Add(new NC.NcPara(A.SL.L(199102), 0.0, radius2));
			int iIdx3 = Parameter.Add(new NC.NcPara(A.SL.L(199107), 0.0, cone));
			int iIdx4 = Parameter.Add(new NC.NcPara(A.SL.L(1422), 0.0, depth));
			int iIdx5 = Parameter.Add(new NC.NcPara(A.SL.L(199089), 0.0, cntSegs));
			// Without a caller-supplied addLen, the seventh parameter's expression is taken from
			// A.SL.L(199122).
			int iIdx6 = Parameter.Add(new NC.NcPara(A.SL.L(199112), 0.0, A.SL.L(199122))); // Add Length
		}
		//---------------------------------------------------------------------------
		protected SolidDovetail(SerializationInfo info, StreamingContext context)
       : base(info, context)
		{
		}
		//---------------------------------------------------------------------------
		public override NC.NcBaseObj Clone(object parentObj)
		{
			SolidDovetail clone = new SolidDovetail(parentObj as NC.NcBaseNode);
			clone.Copy(this);
			return clone;
		}
		//---------------------------------------------------------------------------
		public override bool CreateSolid(M.Matrix34 globMatrix)
		{
			try
			{
				double dLen = Parameter[0].mVal.dVal;
				double dRad = Parameter[1].mVal.dVal;
				double dRad2 = Parameter[2].mVal.dVal;
				double dAlpha = Parameter[3].mVal.dVal;
				double fHeight = Parameter[4].mVal.dVal;
				double fCntSegs = Parameter[5].mVal.dVal;
				double fAddLen = Parameter[6].mVal.dVal;
				double fAddWidth = 0;
				if (Parameter.Count > 7)
					fAddWidth = Parameter[7].mVal.dVal;
				//----
				if (M.Util.Abs(dLen) < 1e-08)
				{
					return false;
				}
				if (M.Util.Abs(dRad) < 1e-08)
				{
					return false;
				}
				if (M.Util.Abs(dRad2) < 1e-08)
				{
					return false;
				}
				if (M.Util.Abs(fHeight) < 1e-08)
				{
					return false;
				}
				// Cone angles below −1e-5 are rejected, and values within 1e-5 of zero snap to
				// exactly 0, which makes the flanks parallel.
				if (dAlpha < -0.00001)
				{
					return false;
				}
				else
				{
					if (dAlpha < 0.00001)
						dAlpha = 0.0;
				}
				// Umrechnung Grad auf Radiant

				if (Math.Abs(fHeight) < 0.00001)
				{
					return false;
				}
				dAlpha = M.Util.DegreesToRadians(dAlpha);
				int iSegCnt = (int)fCntSegs;
				// Originalisierung: Kontur 100 Segmente
				if (iSegCnt > 100)
					iSegCnt = 100;
				// Shortens the top contour by the radius difference so both arcs share one centre:
				// dLen 50, dRad 10 and dRad2 8 give dLen1 48, with centres at x = 40 on both
				// faces.
				double dLen1 = dLen - (dRad - dRad2);
				int iSegs = iSegCnt;
				// Below three segments the flat-ended contour is used, which needs one segment
				// (four points). The top keeps the full length because there is no arc to align.
				if (iSegs < 3)
				{
					iSegs = 1;
					dLen1 = dLen;
				}
				// Both arrays must hold iSegs + 3 entries, matching what GetKonturPoints writes
				// and what the face loops below read.
				M.Vector2[] pPoints = new M.Vector2[iSegs + 3];

				// Init-Kontur
				if (!GetKonturPoints(dAlpha, dLen, dRad, iSegs, pPoints))
				{
					return false;
				}

				int iCount = iSegs + 3;

				double dLen2 = 0.5 * dLen;
				double dSnd = 0.5 * fHeight;

				M.Collections.Poly3List colPoly = new M.Collections.Poly3List();
				M.Geo3D.Poly3 polyTop = new M.Geo3D.Poly3();

				// The bottom cap takes the contour points in reverse order while the top cap takes
				// them forward, so the two caps wind in opposite directions.
				for (int i = iCount - 1; i >= 0; i--)
				{
					polyTop.Points.Add(new M.Vector3(pPoints[i].x, pPoints[i].y, -dSnd));

				}
				int id0 = colPoly.Add(polyTop);

				///---fill Points 2
				M.Vector2[] pPoints2 = new M.Vector2[iSegs + 3];
				if (!GetKonturPoints(dAlpha, dLen1, dRad2, iSegs, pPoints2))
				{
					return false;
				}
				polyTop = new M.Geo3D.Poly3();
				for (int i = 0; i < iCount; i++)
				{
					polyTop.Points.Add(new M.Vector3(pPoints2[i].x, pPoints2[i].y, dSnd));
				}
				int id1 = colPoly.Add(polyTop);

				// Segment-Poly
				long lCount = iSegs + 3;
				// Joins point i and its successor j, wrapping from the last point back to 0, on
				// the bottom contour with the same pair on the top contour. This forms one side
				// face per contour edge and relies on both arrays having the same count and order.
				for (int i = 0; i < lCount; i++)
				{
					// Seg. 1
					polyTop = new M.Geo3D.Poly3();
					int j = i + 1;
					if (j >= lCount)
						j = 0;
					polyTop.Points.Add(new M.Vector3(pPoints[i].x, pPoints[i].y, -0.5 * fHeight));

					int id2 = polyTop.Points.Add(new M.Vector3(pPoints[j].x, pPoints[j].y, -0.5 * fHeight));
					int id3 = polyTop.Points.Add(new M.Vector3(pPoints2[j].x, pPoints2[j].y, 0.5 * fHeight));
					int id4 = polyTop.Points.Add(new M.Vector3(pPoints2[i].x, pPoints2[i].y, 0.5 * fHeight));
					int id5 = colPoly.Add(polyTop);
				}
				// Solid
				Solid sld = new Solid();
				sld.Construct(colPoly, mMatID);
				// Adds an optional block from x = 0 to −|fAddLen|, as thick as the loft. A
				// positive fAddLen takes the wider of the two open-end half-widths and a negative
				// one the narrower; fAddWidth is then added.
				if (Math.Abs(fAddLen) > 0.00001)
				{
					double fWidth = 0.0;
					if (fAddLen > 0.0)
						fWidth = M.Util.Max(M.Util.Abs(pPoints[0].y), M.Util.Abs(pPoints2[0].y));
					else
						fWidth = M.Util.Min(M.Util.Abs(pPoints[0].y), M.Util.Abs(pPoints2[0].y));

					fAddLen = M.Util.Abs(fAddLen);
					fWidth += fAddWidth;
					// Neu fAddLen - Darf nicht negativ sein: dicke

					M.Geo3D.Poly3 poly = new M.Geo3D.Poly3();
					int id6 = poly.Points.Add(new M.Vector3(0.0, -fWidth, -dSnd));
					int id7 = poly.Points.Add(new M.Vector3(0.0, fWidth, -dSnd));
					int id8 = poly.Points.Add(new M.Vector3(-fAddLen, fWidth, -dSnd));
					int id9 = poly.Points.Add(new M.Vector3(-fAddLen, -fWidth, -dSnd));

					M.Vector3 v2 = new M.Vector3(0, 0, 2 * dSnd);
					Solid sld1 = new Solid();
					
					sld1.Sweep(poly, v2, mMatID, mMatID, mMatID);
					//--union
					sld.Union(sld1);
				}
				// A shift by −dLen/2 in X is combined with globMatrix so the length is centred on
				// the local origin; SolidObj still receives the unshifted globMatrix.
				sld.Transform(new M.Matrix4(M.Matrix34.Translation(-dLen2, 0.0, 0.0) * globMatrix));
				mSolid = new NC.Solids.SolidObj(globMatrix, this, sld);
				return true;
			}
			catch (Exception e)
			{
				return false;
			}
		}
		//---------------------------------------------------------------------------
		public static bool GetKonturPoints(double dAlpha, double dLen, double dRad, long lCntSeg, M.Vector2[] pP)
		{
			// Fills pP with lCntSeg + 3 points, or four in the flat case: a flank start at x = 0,
			// the end points, and the mirrored flank start at x = 0. The flanks lean by dAlpha and
			// meet the circle of radius dRad centred at (dLen − dRad, 0) tangentially. Example
			// with dAlpha 0, dLen 50 and dRad 10: Seg 0, a 10, dY1 10, dX 40, dY2 0, so the flanks
			// run from (0, ±10) to (40, ±10) and the arc reaches x = 50. Returns false when dX is
			// below 1e-5.
			double Seg = dRad * Math.Sin(dAlpha);
			double a = dRad - Seg;
			double dY1 = dRad * Math.Cos(dAlpha);
			double dX = dLen - a;
			if (dX < 0.00001)
				return false;
			double dY2 = dX * Math.Tan(dAlpha);
			double defAngle = 0.0;
			double AngleStart = 0.0;

			M.Vector2 pCenter = new M.Vector2();
			long i;
			// With fewer than three segments the end is flat. The lower flank through pP[0] and
			// the arc start is intersected with the vertical line x = dLen, and pP[1] and pP[2]
			// become that point and its mirror in Y; false is returned if the lines do not meet.
			if (lCntSeg < 3)
			{
				defAngle = (Math.PI - 2 * dAlpha) / 1;
				AngleStart = -Math.PI / 2 + dAlpha;
				pCenter = new M.Vector2((dLen - dRad), 0.0);
				pP[0] = new M.Vector2(0.0, -dY1 - dY2);
				pP[1] = new M.Vector2(pCenter.x + dRad * Math.Cos(AngleStart),
									  pCenter.y + dRad * Math.Sin(AngleStart));
				pP[3] = new M.Vector2(0.0, dY1 + dY2);

				M.Vector2 p0 = new M.Vector2(dLen, -0.1);
				M.Vector2 p1 = new M.Vector2(dLen, 0.1);
				M2.Line2 line = new M2.Line2(pP[0], pP[1]);
				M2.Line2 line1 = new M2.Line2(p0, p1);
				M.IntersectionResult inter = line.Intersection(line1);
				if (!inter.IsIntersecting)
					return false;

				pP[1] = new M.Vector2(inter.Intersection2.x, inter.Intersection2.y);
				pP[2] = new M.Vector2(inter.Intersection2.x, -inter.Intersection2.y);
			}
			else
			{
				pP[0] = new M.Vector2(0.0, -dY1 - dY2);
				pCenter = new M.Vector2((dLen - dRad), 0.0);
				defAngle = (Math.PI - 2 * dAlpha) / lCntSeg;
				AngleStart = -Math.PI / 2 + dAlpha;
				// Steps from −90° + dAlpha to 90° − dAlpha in lCntSeg equal increments, writing
				// lCntSeg + 1 arc points into pP[1] through pP[lCntSeg + 1]. After the loop i
				// equals lCntSeg + 1, so the closing flank point lands in the last slot.
				for (i = 0; i <= lCntSeg; i++)
				{
					pP[1 + i] = new M.Vector2(pCenter.x + dRad * Math.Cos(AngleStart),
											pCenter.y + dRad * Math.Sin(AngleStart));
					AngleStart += defAngle;
				}
				pP[1 + i] = new M.Vector2(0.0, dY1 + dY2);
			}
			return true;
		}
	};
}
