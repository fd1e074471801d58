using System;

using Brivelin.CyMath;

using Brivelin.CySolid;
using Brivelin.CyMath.Geo3D;


namespace Brivelin.CyNcStruct.CAM
{
 /// <summary>
 /// Represents the 
 /// CNC - Structure and data elements.
 /// To define CNC
 /// </summary>
	public class CncBase
	{
		public CncBase()
		{
		}
		/// <summary>
		/// New node starting with two parameters defaulting to 0.0 and a difference boolean
		/// operation. The Add return indices are not used.
		/// </summary>
		public static NcNode New_CNC()
		{
			NcNode tn = new NcNode();

			int encoderA = tn.Parameter.Add(new NcPara(A.NW.L(961), 0.0, A.NW.L(2361)));
			int encoderB = tn.Parameter.Add(new NcPara(A.NW.L(966), 0.0, A.NW.L(2386)));

			tn.BooleanOperation = eBooleanOperation.eDifference;
			return tn;
		}
	}
	public class CncBasePara
	{
		private String errTxt;
		public Vector3 locPt = new Vector3();
		public CncBasePara()
		{
		}
		/// <summary>
		/// errTxt stays null for the public constructor, so Error is null until this overload is
		/// used.
		/// </summary>
		internal CncBasePara(string txt)
		{
			this.errTxt = txt;
		}
		/// <summary>
		/// returns the last found error or null
		/// </summary>
		public string Error
		{
			get
			{
				return errTxt;
			}
		}
	} // CncBasePara
} // Brivelin.CyNcStruct.CAM
