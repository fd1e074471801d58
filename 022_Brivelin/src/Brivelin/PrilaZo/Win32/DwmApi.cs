/*
 * Declares DwmIsCompositionEnabled, which writes a nonzero flag when desktop composition is on.
 */
using System.Runtime.InteropServices;

namespace Brivelin.PrilaZo.Win32
{
	public sealed class DwmApi
	{
		// WINAPI DwmIsCompositionEnabled(BOOL *)
		[DllImport("dwmapi.dll")]
		public static extern int DwmIsCompositionEnabled(ref int pfEnabled);

		private DwmApi()	{}
	}
}
