/*
 * timeGetTime returns milliseconds since Windows started as a uint that wraps after about 49.7
 * days; each timeBeginPeriod call needs a matching timeEndPeriod with the same value.
 */
using System.Runtime.InteropServices;

namespace Brivelin.PrilaZo.Win32 {
	/// <summary>
	/// Summary description for Winmm.
	/// </summary>
	public sealed class WinMMAPI {
		#region Constructors
		private WinMMAPI() { uint dwReturn = timeBeginPeriod(1); }
		#endregion
		
		#region API functions
		[DllImport("Winmm.dll")]
		public static extern uint timeGetTime();
		[DllImport("Winmm.dll")]
		public static extern uint timeBeginPeriod(uint uPeriod);
		[DllImport("Winmm.dll")]
		public static extern uint timeEndPeriod(uint uPeriod);
		#endregion
	}
}
