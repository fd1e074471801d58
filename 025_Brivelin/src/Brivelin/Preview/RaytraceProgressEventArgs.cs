namespace Brivelin.Preview {
	using System;

	/// <summary>
	/// Arguments of the preview's RaytraceProgressAbort event.
	/// </summary>
	public class RaytraceProgressEventArgs : EventArgs, IRaytraceProgressEventArgs {
		private bool abort;
		private double progress;

		public bool Abort {
			get { return abort; }
			set { abort = value; }
		}

		public double Progress {
			get { return progress; }
			set { progress = value; }
		}
	}
}
