/*
 * Represents a straight element of given length that is queried as a line rather than as a solid.
 * GetLine maps a segment along local Z through the node's computed global matrix, and CreateSolid
 * returns false in every case.
 */
using System;
using System.Runtime.Serialization;
using C = Brivelin.CyCore;
using NC = Brivelin.CyNcStruct;
using M = Brivelin.CyMath;
using Solid = Brivelin.CySolid.Solid;

namespace Brivelin.AECPlus.NcStruct.Solids {
	[Serializable()]
	public class SolidLine : NC.NcBaseSolid {
		//---------------------------------------------------------------------------
		public SolidLine(NC.NcBaseNode parent) : base(parent) {
		}
		//---------------------------------------------------------------------------
		public SolidLine(NC.NcBaseNode parent, string name,
				string lenX) : base(parent) {
			Name = name;
			Parameter.SetCapacity(1);
			int iIdx0 = Parameter.Add(new NC.NcPara(A.SL.L(199092), 0.0, lenX));
		}
		//---------------------------------------------------------------------------
		protected SolidLine(SerializationInfo info, StreamingContext context)
		 : base(info, context) {
		}
		//---------------------------------------------------------------------------
		public override NC.NcBaseObj Clone(object parentObj) {
			SolidLine clone = new SolidLine(parentObj as NC.NcBaseNode);
			clone.Copy(this);
			return clone;
		}
		//---------------------------------------------------------------------------
		public M.Geo3D.Line3 GetLine() {
			// The length is split evenly on both sides of the origin along local Z: a value of 100
			// gives local ends (0, 0, −50) and (0, 0, 50) before MultPoint moves them into global
			// coordinates. Any exception yields null.
			int tansId = 0;
			try {
				M.Matrix34 globMatrix = ComputeGlobalMatrix(out tansId);
				double dLenZ = Parameter[0].mVal.dVal / 2.0;
				M.Vector3 v1 = new M.Vector3(0.0, 0.0, -dLenZ);
				M.Vector3 v2 = new M.Vector3(0.0, 0.0, dLenZ);
				M.Geo3D.Line3 line = new M.Geo3D.Line3(globMatrix.MultPoint(v1),
																							 globMatrix.MultPoint(v2));
				return line;
			}
			catch (Exception e) {
				return null;
			}
		}
		//---------------------------------------------------------------------------
		public override bool CreateSolid(M.Matrix34 globMatrix) {
			try {
				// No solid is built here, so mSolid is not set by this method.
				return false;			
			}
			catch (Exception e) {
				return false;
			}
		}
	};
}
