/*
 * Describes a cylinder approximated by a regular polygon, using a length, a radius and a segment
 * count stored in that order. CreateSolid halves the length, places the polygon in the XY plane at
 * z equal to minus that half, and sweeps it by the full length along local Z. It then transforms
 * the result by the global matrix into mSolid. A near-zero length or radius, or any exception,
 * gives false.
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
	public class SolidZylinder : NcBaseSolid
	{
		public SolidZylinder( NcBaseNode parent) : base( parent )
		{
		}

		public SolidZylinder( NcBaseNode parent, 
			string name, string lenX, string radius, string cntSegs)
			: base( parent )
		{
			int i;
			Name = name;
			// The Add order sets the indices 0 to 2 that CreateSolid reads.
			Parameter.SetCapacity( 3);
			i = Parameter.Add( new NcPara( A.SL.L(199092), 0.0, lenX));
			i = Parameter.Add( new NcPara( A.SL.L(199167), 0.0, radius));
			i = Parameter.Add( new NcPara( A.SL.L(199089), 0.0, cntSegs));
		}

		//-------------------------------------

		protected SolidZylinder( SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}


		//-------------------------------------

		public override NcBaseObj Clone( object parentObj)
		{
			SolidZylinder newSolid = new SolidZylinder( parentObj as NcBaseNode);
			newSolid.Copy( this);
			return newSolid;
		}

		//-------------------------------------

		public override bool CreateSolid( Matrix34 globMatrix)
		{
			try
			{
				double lenX	    = Parameter[0].mVal.dVal/ 2;
				// Unlike the length, the radius is used as given and is not halved.
				double radius   = Parameter[1].mVal.dVal;
				int    segs     = (int)Parameter[2].mVal.dVal;

				if( Util.Abs(lenX)   < 1.0e-8) return false;
				if( Util.Abs(radius) < 1.0e-8) return false;

				Poly3 sect = new Poly3();
				// Kreis
				int pts = Util.Max( 3, segs);
				// At least three points are used; segs 0 gives a triangle with 120-degree steps,
				// and segs 12 gives 30-degree steps.
				double arc = 2*Math.PI / pts;
				double alpha = 0.0;
				int ii;
				for( ii=0; ii<pts; ii++)
				{
					sect.Points.Add( new Vector3( radius * Math.Cos( alpha), 
													radius * Math.Sin( alpha),
													-lenX));
					alpha += arc;
				}

				// Although the length parameter is named for X, the cylinder axis runs along local
				// Z before the global matrix is applied.
				Vector3 sweepDelta = new Vector3( 0, 0, 2.0*lenX);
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
