using Brivelin.CySolid;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.MeltaBex;
using Brivelin.CyAEC;
using Brivelin.CyNcStruct;

namespace Brivelin.AECPlus
{
	/// <summary>
	/// Brivelin.AECPlus.CncParaEvents summarize some parameters which is commun between box, sheet
	/// </summary>
	public class CncParaEvents
	{
		/// <summary>
		/// This defaults to false, so automatic machining stays off until a caller turns it on.
		/// </summary>
		public bool			isAutoCnc		= false;

		public CncParaEvents()	{		}

		#region CncParaEvents Methods

		/// <summary>
		/// Create autoNc
		/// </summary>
		public static NcAttribute CreateAutoNcAttribute()
		{
			// Each call builds a new attribute and shares no instance; the third constructor
			// argument is always false.
			return new NcAttribute(A.SL.L(50), A.SL.L(65), false); //$NON-NLS-1 //$NON-NLS-2
		}
		#endregion	
	}
}
