/*
 * Describes a tenon as a prism swept along local Z, driven by length, width, height and a segment
 * count stored in that order. CreateSolid halves the three sizes and builds a cross-section in the
 * XY plane at z = -lenZ. It picks the section shape by segment count and proportions: a rectangle
 * when the count is 0 or less, a polygonal circle when both half-sizes match, and otherwise an
 * outline with two rounded ends whose radius is the smaller half-size. The section is swept 2·lenZ
 * along Z and transformed by the global matrix. Near-zero sizes or any exception give false.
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
	public class SolidTenon : NcBaseSolid
	{
		public SolidTenon( NcBaseNode parent) : base( parent )
		{
		}

		public SolidTenon( NcBaseNode parent, 
			string name, string lenX, string widthY, string heightZ, string cntSegs)
			: base( parent )
		{
			int i;
			Name = name;
			Parameter.SetCapacity( 4);
			i = Parameter.Add( new NcPara( A.SL.L(199092), 0.0, lenX));
			i = Parameter.Add( new NcPara( A.SL.L(199125), 0.0, widthY));
			i = Parameter.Add( new NcPara( A.SL.L(199130), 0.0, heightZ));
			i = Parameter.Add( new NcPara( A.SL.L(199089), 0.0, cntSegs));
		}

		//-------------------------------------

		protected SolidTenon( SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}


		//-------------------------------------

		public override NcBaseObj Clone( object parentObj)
		{
			SolidTenon newSolid = new SolidTenon( parentObj as NcBaseNode);
			newSolid.Copy( this);
			return newSolid;
		}

		//-------------------------------------

		public override bool CreateSolid( Matrix34 globMatrix)
		{
			try
			{
				// All three sizes are halved so the section and the sweep are centred on the
				// origin.
				double lenX	    = Parameter[0].mVal.dVal/ 2;
				double lenY     = Parameter[1].mVal.dVal/ 2;
				double lenZ     = Parameter[2].mVal.dVal/ 2;
				// The segment count is truncated toward zero, so 2.9 becomes 2.
				int    segs     = (int)Parameter[3].mVal.dVal;

				if( Util.Abs(lenX) < 1.0e-8) return false;
				if( Util.Abs(lenY) < 1.0e-8) return false;
				if( Util.Abs(lenZ) < 1.0e-8) return false;

				Poly3 sect = new Poly3();
				// The rectangle check comes first, so the later branches can divide by segs
				// without it being zero.
				if( segs <= 0)
				{
					// Rechteck
					int isect3 = sect.Points.Add( new Vector3(-lenX, -lenY, -lenZ));
					int isect2 = sect.Points.Add( new Vector3( lenX, -lenY, -lenZ));
					int isect1 = sect.Points.Add( new Vector3( lenX, +lenY, -lenZ));
					int isect0 = sect.Points.Add( new Vector3(-lenX, +lenY, -lenZ));
				}
				else if( Util.Abs( lenX - lenY) < 1.0e-8)
				{
					// Kreis
					long isegs = 2*segs;
					// The circle uses 2·segs points spaced π/segs apart. For example, segs 8 gives
					// 16 points 22.5 degrees apart, with radius lenX.
					double arc = Math.PI / segs;
					double r   = lenX;
					double alpha = 0.0;
					int ii;
					for( ii=0; ii<isegs; ii++)
					{
						sect.Points.Add( new Vector3( r*Math.Cos( alpha), 
							                          r*Math.Sin( alpha),
													  -lenZ));
						alpha += arc;
					}
				}
				else if( lenX > lenY)
				{
					// angelehnt an Linse
					double arc = Math.PI / segs;
					// When X is longer, the rounded ends have radius lenY and are centred at ±delx
					// on X. Example: lenX 0.05, lenY 0.02, segs 4 give delx 0.03, steps of 45
					// degrees and 2·segs + 2 = 10 points.
					double rrr  = lenY;
					double alpha = -Math.PI/2.0 + arc;

					double delx = lenX - rrr;

					// Start
					int is0 = sect.Points.Add( new Vector3( delx, -lenY, -lenZ));

					int ii;
					for( ii=1; ii<segs; ii++)
					{
						sect.Points.Add( new Vector3( delx + rrr*Math.Cos( alpha), 
													  rrr*Math.Sin( alpha),
													  -lenZ));
						alpha += arc;
					}

					int ic1 = sect.Points.Add( new Vector3( delx, lenY, -lenZ));
					int ic0 = sect.Points.Add( new Vector3( -delx, lenY, -lenZ));

					// The second arc starts a half turn later and is mirrored to the -delx centre,
					// which closes the outline in the same direction.
					alpha = Math.PI /2.0 + arc;
					for( ii=1; ii<segs; ii++)
					{
						sect.Points.Add( new Vector3( -delx + rrr*Math.Cos( alpha),
													  rrr*Math.Sin( alpha),
													  -lenZ));
						alpha += arc;
					}

					int end = sect.Points.Add( new Vector3( -delx, -lenY, -lenZ));

				}
				else
				{
					// angelehnt an Linse
					double arc = Math.PI / segs;
					// When Y is longer, the rounded ends have radius lenX and are centred at
					// ±delta on Y. The upper arc runs from 0 to π and the lower from π to 2π.
					double rrr  = lenX;
					double alpha = arc;

					double delta = lenY - rrr;

					// Start
					int is0 = sect.Points.Add( new Vector3( lenX, delta, -lenZ));

					int ii;
					for( ii=1; ii<segs; ii++)
					{
						sect.Points.Add( new Vector3( rrr*Math.Cos( alpha), 
													  delta + rrr*Math.Sin( alpha),
													  -lenZ));
						alpha += arc;
					}
					int ic1 = sect.Points.Add( new Vector3( -lenX, delta, -lenZ));
					int ic0 = sect.Points.Add( new Vector3( -lenX, -delta,  -lenZ));

					alpha = Math.PI + arc;
					for( ii=1; ii<segs; ii++)
					{
						sect.Points.Add( new Vector3( rrr*Math.Cos( alpha),
													  -delta + rrr*Math.Sin( alpha),
													  -lenZ));
						alpha += arc;
					}
					int end = sect.Points.Add( new Vector3( lenX, -delta,  -lenZ));
				}

				// The section lies at z = -lenZ, so sweeping by 2·lenZ centres the prism on Z.
				Vector3 sweepDelta = new Vector3( 0, 0, 2.0*lenZ);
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
