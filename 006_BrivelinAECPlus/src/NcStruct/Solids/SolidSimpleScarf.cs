/*
 * Describes a simple scarf cut as a swept solid defined by five parameters stored in a fixed
 * order. CreateSolid halves lenX and builds a six-point stepped profile in the YZ plane at x =
 * -lenX. It then sweeps that profile 2·lenX along X, so the solid keeps the full given length
 * centred on the origin. Any of the five values near zero makes it return false, as does any
 * exception.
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
	[Serializable]
	public class SolidSimpleScarf : NcBaseSolid
	{
		public SolidSimpleScarf( NcBaseNode parent) : base( parent )
		{
		}

		public SolidSimpleScarf( NcBaseNode parent, 
			string name, string lenX, string widthY, string heightZ, string depth1, string depth2)
			: base( parent )
		{
			int i;
			Name = name;
			// The Add order sets the indices 0 to 4 that CreateSolid reads.
			Parameter.SetCapacity( 5);
			i = Parameter.Add( new NcPara( A.SL.L(199092), 0.0, lenX));
			i = Parameter.Add( new NcPara( A.SL.L(199125), 0.0, widthY));
			i = Parameter.Add( new NcPara( A.SL.L(199130), 0.0, heightZ));
			i = Parameter.Add( new NcPara( A.SL.L(199152), 0.0, depth1));
			i = Parameter.Add( new NcPara( A.SL.L(199157), 0.0, depth2));
		}

		//-------------------------------------

		protected SolidSimpleScarf( SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}


		//-------------------------------------

		public override NcBaseObj Clone( object parentObj)
		{
			SolidSimpleScarf newSolid = new SolidSimpleScarf( parentObj as NcBaseNode);
			newSolid.Copy( this);
			return newSolid;
		}

		//-------------------------------------

		public override bool CreateSolid( Matrix34 globMatrix)
		{
			try
			{
				double lenX	    = Parameter[0].mVal.dVal;
				double width    = Parameter[1].mVal.dVal;
				double hgt	    = Parameter[2].mVal.dVal;
				double d1	    = Parameter[3].mVal.dVal;
				double d2	    = Parameter[4].mVal.dVal;
				
				if( Util.Abs( lenX)    < 1.0e-8) return false;
				if( Util.Abs( width)   < 1.0e-8) return false;
				if( Util.Abs( hgt)     < 1.0e-8) return false;
				// Both depths must be non-zero; only their sum d1 + d2 is used below.
				if( Util.Abs( d1)      < 1.0e-8) return false;
				if( Util.Abs( d2)      < 1.0e-8) return false;

				// With the factor at 1.0 these lines change nothing. A different factor would
				// scale lenX, width and hgt but not d1 or d2.
				double xFactor = 1.0;
				lenX /= 2;
				lenX *= xFactor;
				width *= xFactor;
				hgt *= xFactor;

				// The halved length also serves as the profile's overhang below and to the side.
				double len = lenX;
				Poly3 sect = new Poly3();
				// Example: lenX 0.2, width 0.1, hgt 0.2, d1 0.03, d2 0.02 give the (y, z) points
				// (-0.1,-0.1), (0.1,-0.1), (0.1,0), (0,0.15), (0,0.25) and (-0.1,0.25). The step
				// sits at hgt - d1 - d2.
				int i1 = sect.Points.Add( new Vector3( -lenX, -len,   -len));
				    sect.Points.Add( new Vector3( -lenX,  width, -len));
				    sect.Points.Add( new Vector3( -lenX, width, 0));
				int i3 = sect.Points.Add( new Vector3( -lenX, 0, hgt - d1 - d2));
				int i4 = sect.Points.Add( new Vector3( -lenX, 0, hgt - d1 - d2 + len));
				int i5 = sect.Points.Add( new Vector3( -lenX, -len, hgt - d1 - d2 + len));


				// Sweeping by twice the halved length restores the original X extent.
				Vector3 sweepDelta = new Vector3( 2.0*lenX, 0,0);
				Solid angleSolid   = new Solid( );
				angleSolid.Sweep( sect, sweepDelta, base.MaterialID, base.MaterialID, base.MaterialID);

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
