/*
 * Static helper that logs an exception's stack trace at Debug level through Logging. The exception
 * message itself is not written.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyAEC;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus
{
	/// <summary>
	/// Summary description for Globals.
	/// </summary>
	public class Globals
	{
		public Globals()
		{

		}
		public static void ShowError (Exception ex)
		{
			Logging.Log(null, ex.StackTrace, LoggingType.Debug);
		}
	}
}
