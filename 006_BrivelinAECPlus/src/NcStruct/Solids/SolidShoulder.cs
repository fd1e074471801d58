/*
 * Describes a shoulder cut as a swept solid driven by seven parameters. The full constructor
 * stores the parameters in a fixed order, and CreateSolid reads them back by index 0 to 6.
 * CreateSolid works out a profile in the local YZ plane at x = -lenX from height, angle, the two
 * depths and the joint. It may move two corners using ray intersections, then sweeps the profile
 * 2·lenX along X and applies the global matrix. The result is stored in mSolid. CreateSolid
 * returns false for near-zero sizes, when both joint and depth1 are positive, or on any exception.
 */
using System;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CyAEC;

namespace Brivelin.AECPlus.NcStruct.Solids
{
	/// <summary>
	/// Kimmung
	/// </summary>
	[Serializable]
	public class SolidShoulder : NcBaseSolid
	{
		public SolidShoulder( NcBaseNode parent) : base( parent )
		{
		}

		public SolidShoulder( NcBaseNode parent, 
			string name, string lenX, string widthY, string heightZ, string angle, string depth1, string depth2, string joint)
			: base( parent )
		{
			Name = name;
			// The order of the Add calls fixes the indices CreateSolid reads, so reordering them
			// would swap parameter meanings.
			Parameter.SetCapacity( 7);
			int i;
			i = Parameter.Add( new NcPara( A.SL.L(199092), 0.0, lenX));
			i = Parameter.Add( new NcPara( A.SL.L(199125), 0.0, widthY));
			i = Parameter.Add( new NcPara( A.SL.L(199130), 0.0, heightZ));
			i = Parameter.Add( new NcPara( A.SL.L(199147), 0.0, angle));
			i = Parameter.Add( new NcPara( A.SL.L(199152), 0.0, depth1));
			i = Parameter.Add( new NcPara( A.SL.L(199157), 0.0, depth2));
			i = Parameter.Add( new NcPara( A.SL.L(199162), 0.0, joint));
		}

		//-------------------------------------

		protected SolidShoulder( SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}


		//-------------------------------------

		public override NcBaseObj Clone( object parentObj)
		{
			// The cast uses `as`, so a parent that is not an NcBaseNode gives the clone a null
			// parent instead of throwing.
			SolidShoulder newSolid = new SolidShoulder( parentObj as NcBaseNode);
			newSolid.Copy( this);
			return newSolid;
		}

		//-------------------------------------

		public override bool CreateSolid( Matrix34 globMatrix)
		{
			try
			{
				double lenX	= Parameter[0].mVal.dVal;
				double width= Parameter[1].mVal.dVal;
				double hgt	= Parameter[2].mVal.dVal;
				double angle= Parameter[3].mVal.dVal;
				double d1	= Parameter[4].mVal.dVal;
				double d2	= Parameter[5].mVal.dVal;
				// Index 6 holds the joint value, called x here.
				double x	= Parameter[6].mVal.dVal;
				
				if( Util.Abs( lenX)   < 1.0e-8) return false;
				if( Util.Abs( width)  < 1.0e-8) return false;
				if( Util.Abs( hgt)    < 1.0e-8) return false;
				// Joint and depth1 cannot both be positive; a shoulder with both set produces no
				// solid.
				if( x > 1.0e-5 && d1 > 1.0e-5)  return false;

				// The angle is in degrees, and each trigonometric call converts it to radians.
				double len1 = x / Math.Cos( angle / 180 * Math.PI);
				double len2 = x * Math.Sin( angle / 180 * Math.PI);

				double zz = d2 / Math.Sin( angle / 180 * Math.PI);
				double z  = d2 / Math.Sin( ( 90 - angle) / 180 * Math.PI) + len1; 
				double yy = hgt / Math.Tan( angle / 180 * Math.PI) - len2;
				// Since 180 - angle - a equals a, zD works out to hgt - d1. Example: angle 45, hgt
				// 0.1, d1 0.01, x 0, d2 0 gives yy 0.1, a 67.5, t3 ≈ 0.01082, yD ≈ 0.10414 and zD
				// 0.09.
				double a  = ( 180 - angle) / 2;
				double t3 = d1 / Math.Sin( a / 180 * Math.PI);
				double yD = yy + t3 * Math.Cos( ( 180 -angle - a) / 180 * Math.PI);
				double zD = hgt - t3 * Math.Sin( ( 180 -angle - a) / 180 * Math.PI);

				double len = lenX;
				// The profile reaches at least 0.05 beyond yD, so the chamfer point stays inside
				// the outline.
				len = Math.Max( yD + 0.05, len);

				Poly3 sect = new Poly3();
				// Six fixed points outline the base profile. The outline spans from -len to 2·len
				// in Z and from 0 to len in Y; len is the larger of lenX and yD + 0.05.
				sect.Points.Add( new Vector3( -lenX, 0.0, 0.0));
				int iSect = sect.Points.Add( new Vector3( -lenX, 0.0, -len));
				sect.Points.Add( new Vector3( -lenX, len, -len));
				int iLen1  = sect.Points.Add( new Vector3( -lenX, len, 2.0*len));
				int iYY  = sect.Points.Add( new Vector3( -lenX, yy, 2.0*len));
				sect.Points.Add( new Vector3( -lenX, yy, hgt));
				// The chamfer point is added only when it differs from (yy, hgt), which in
				// practice means d1 is non-zero.
				if( Math.Abs( yy - yD) > 1.0e-5 || Math.Abs( hgt - zD) > 1.0e-5)
				{
					int iYD  = sect.Points.Add( new Vector3( -lenX, yD, zD));
				}
				// The point (zz, z) is added when either value is positive, and (zz, 0) only when
				// zz is positive. The total point count is therefore 6, 7, 8 or 9.
				if( zz > 1.0e-5 || z > 1.0e-5)
				{
					int iZZ  = sect.Points.Add( new Vector3( -lenX, zz, z));
				}
				if( zz > 1.0e-5)
				{
					int iZX  = sect.Points.Add( new Vector3( -lenX, zz, 0.0));
				}

				// Berechnung des Schnittpunkts zweier rays
				if( sect.Points.Count == 7)
				{
					// This step runs only when exactly one optional point was added, so index 6 is
					// that point. Two rays run toward point 5 and point 0; their origins are
					// shifted 0.02 in -Y and intersected with the edges leading from point 6.
					RayXYZ rayLen1 = new RayXYZ( true, sect.Points[iYY], sect.Points[5]);
					RayXYZ rayHgt  = new RayXYZ( true, sect.Points[6], sect.Points[5]);
					RayXYZ rayBot  = new RayXYZ( true, sect.Points[6], sect.Points[0]);
					RayXYZ rayEnd  = new RayXYZ( true, sect.Points[iSect], sect.Points[0]);
						
					double dSetBack = 0.02;
					rayLen1.Org.y -= dSetBack;
					rayEnd.Org.y  -= dSetBack;

					// Neuberechnung von iYY
					Vector3 v = RayXYZ.InterSectionTwoRays( rayLen1, rayHgt);
					if( v != null)
					{
						// Corners move only when the intersection is more than 0.01 below (or,
						// further down, above) the existing point in Z. A null result leaves the
						// profile unchanged.
						if( v.z < sect.Points[iYY].z - 0.01)
						{
							sect.Points[iYY].CopyValuesFrom( rayLen1.Org);
							sect.Points[5].CopyValuesFrom( v);
						}
					}
					// Neuberechnung von iSect
					v = RayXYZ.InterSectionTwoRays( rayEnd, rayBot);
					if( v != null)
					{
						if( v.z > sect.Points[iSect].z + 0.01)
						{
							sect.Points[iSect].CopyValuesFrom( rayEnd.Org);
							sect.Points[ 0].CopyValuesFrom( v);
						}
					}
				}

				// The profile sits at x = -lenX, so sweeping by 2·lenX centres the solid on X.
				Vector3 sweepDelta = new Vector3( 2.0*lenX, 0,0);
				Solid angleSolid   = new Solid( );
				angleSolid.Sweep( sect, sweepDelta, base.MaterialID, base.MaterialID, base.MaterialID);

				// The solid is built in local coordinates and only then moved by the global
				// matrix. mSolid keeps both the matrix and this owner.
				angleSolid.Transform( new Matrix4( globMatrix));
				mSolid = new SolidObj( globMatrix, this, angleSolid);

				return true;
			}
			catch
			{
			}

			return false;
		}

	}

}
