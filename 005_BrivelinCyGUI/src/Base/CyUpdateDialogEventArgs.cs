using System;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Raised when dialog data has been applied: to a target object (AppliedToObject), or to the
	/// data itself (AppliedToData, no target).
	/// </summary>
	public class CyUpdateDialogEventArgs : EventArgs
	{
		private object target;

		public CyUpdateDialogEventArgs()
		{
		}

		public CyUpdateDialogEventArgs(object target)
		{
			this.target = target;
		}

		public object Target
		{
			get { return target; }
		}
	}
}
