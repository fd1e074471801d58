/*
 * Builds a CNC node tree for a shoulder joint. The tree has a root CNC node and one child start
 * node. The start node holds a shoulder solid, plus a tenon solid merged in by union when iMorTen
 * is 1. The solids get their sizes and movements as strings. The root stores numeric values taken
 * from inherited fields and from dJoint. The start node's parameters reuse the root's parameter
 * names and carry, as their third argument, strings also given to the shoulder solid. Any
 * exception during construction is swallowed and null is returned, so callers must check the
 * result.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CySolid;

namespace Brivelin.AECPlus.NcStruct.CAM.Shoulders
{
	public class ParaBraceShoulder : ParaBaseShoulder
	{
		/// <summary>
		/// Default joint value. It only reaches the tree as the root parameter added further down;
		/// changing it before calling New_CNC changes that stored value.
		/// </summary>
		public double					dJoint	= 0.003;

		public ParaBraceShoulder() : base()
		{
		}

		/// <summary>
		/// Returns a fresh tree on every call and does not keep a reference to it.
		/// </summary>
		public Brivelin.CyNcStruct.NcNode New_CNC()
		{
			try
			{
				Brivelin.CyNcStruct.NcNode cnc = Brivelin.CyNcStruct.CAM.CncBase.New_CNC();
				cnc.Name = A.SL.L(188358);

				Brivelin.CyNcStruct.NcNode startNode = new Brivelin.CyNcStruct.NcNode( cnc);
				startNode.Name = A.SL.L(199170);

				Brivelin.AECPlus.NcStruct.Solids.SolidShoulder iStart = new Brivelin.AECPlus.NcStruct.Solids.SolidShoulder( startNode, 
					A.SL.L(199191),
					A.SL.L(199208),
					A.SL.L(199208),
					A.SL.L(199221),
					A.SL.L(199228),
					A.SL.L(199235),
					A.SL.L(199242),
					A.SL.L(199249) );
				// The shoulder's movement list gets a rotation, a translation and a mirror, in
				// that order. The returned indices are kept only in locals.
				int iSMove4 = iStart.Movements.Add( new Brivelin.CyNcStruct.NcMovementRotationGRAD( A.SL.L(199122),
					A.SL.L(199122),
					A.SL.L(199256)) );
				iStart.Movements.Add( new Brivelin.CyNcStruct.NcMovementTranslation( A.SL.L(199261),
					A.SL.L(199122),
					A.SL.L(199122)));
				int iSMove6 = iStart.Movements.Add( new Brivelin.CyNcStruct.NcMovementMirrow( A.SL.L(199296),
					A.SL.L(199122),
					A.SL.L(199122)));
				// The shoulder is added first, so it sits before any tenon in the start node's
				// solid list.
				int i0 = startNode.Solids.Add( iStart);


				// Only the exact value 1 adds the tenon; any other value, including 0, leaves a
				// shoulder-only node.
				if( iMorTen == 1)
				{
					Brivelin.AECPlus.NcStruct.Solids.SolidTenon iStartZapfen = new Brivelin.AECPlus.NcStruct.Solids.SolidTenon( startNode, 
						A.SL.L(199303),
						A.SL.L(199314),
						A.SL.L(199393),
						A.SL.L(199402),
						A.SL.L(199471) );
					// The tenon gets six movements: translations and rotations alternate, and a
					// mirror comes last.
					int iSZMove0 = iStartZapfen.Movements.Add( new Brivelin.CyNcStruct.NcMovementTranslation( A.SL.L(199122),
						A.SL.L(199122),
						A.SL.L(199474) ) );
					int iSZMove1 = iStartZapfen.Movements.Add( new Brivelin.CyNcStruct.NcMovementRotationGRAD( A.SL.L(199122),
						A.SL.L(199509),
						A.SL.L(199122) ));
					int iSZMove2 = iStartZapfen.Movements.Add( new Brivelin.CyNcStruct.NcMovementTranslation( A.SL.L(199122),
						A.SL.L(199122),
						A.SL.L(199516) ));
					int iSZMove3 = iStartZapfen.Movements.Add( new Brivelin.CyNcStruct.NcMovementRotationGRAD( A.SL.L(199122),
						A.SL.L(199611),
						A.SL.L(199122) ));
					int iSZMove5 = iStartZapfen.Movements.Add( new Brivelin.CyNcStruct.NcMovementTranslation( A.SL.L(199741),
						A.SL.L(199122),
						A.SL.L(199122) ));
					int iSZMove6 = iStartZapfen.Movements.Add( new Brivelin.CyNcStruct.NcMovementMirrow( A.SL.L(199770),
						A.SL.L(199122),
						A.SL.L(199122) ) );
					// The tenon is set to union so it is joined onto the shoulder rather than cut
					// from it.
					iStartZapfen.BooleanOperation = Brivelin.CyNcStruct.eBooleanOperation.eUnion;
					startNode.Solids.Add( iStartZapfen);
				}

				// setup parameter in CNC
				int iRefCycle = cnc.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199787),
					(double)RL, null));
				// Integer and enum-like fields such as RL, iMorTen and splinterFree are cast to
				// double, because every parameter value here is a double.
				int iAngle = cnc.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199084),
					dAngle, null));
				int iDepth1 = cnc.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199152),
					dDepth1, null));
				int iDepth2 = cnc.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199157),
					dDepth2, null));
				int iMTyp = cnc.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199792),
					(double)iMorTen, 
					null ));

				int iJoint = cnc.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199799),
					dJoint, 
					null ));
				int iSplFr = cnc.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199804), 
					(double)splinterFree, 
					null ));

				///////////////////////////////////////////////////////////////////////////////////
				cnc.Typ = 1001;
				// The root's type and reference page are set after the parameters, before the
				// start node is attached.
				cnc.RefPageTyp = refPage;

				// The start-node parameters have value 0 and a text argument. Several reuse a root
				// parameter's name (for example the angle and depth names) with the string the
				// shoulder solid received for the same quantity.
				startNode.Parameter.Add( new Brivelin.CyNcStruct.NcPara(A.SL.L(199130), 
					0, 
					A.SL.L(199221) ));
				int iSLenZ = startNode.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199787),
					0, 
					A.SL.L(199296) ));
				int iSDepth = startNode.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199084),
					0, 
					A.SL.L(199228) ) );
				startNode.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199152),
					0, 
					A.SL.L(199235) ) );
				startNode.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199157),
					0, 
					A.SL.L(199242) ) );
				startNode.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199792),
					0, 
					A.SL.L(199811) ) );
				int iSJoint = startNode.Parameter.Add( new Brivelin.CyNcStruct.NcPara( A.SL.L(199799),
					0, 
					A.SL.L(199249) ) );


				// The start node is set to union, like the tenon inside it.
				startNode.BooleanOperation = Brivelin.CyNcStruct.eBooleanOperation.eUnion;

				// The start node was constructed with cnc as its parent, but it is only listed as
				// a client here. Returning before this line would leave the tree without it.
				cnc.Clients.Add( startNode);

				return cnc;
			}
			catch (Exception )
			{
			}


			// Reached only when an exception was caught above.
			return null;
		}
	
	}
}
