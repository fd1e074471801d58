using System;
using System.Reflection;

using Brivelin.PrilaZo;

namespace Brivelin.CyGUI {
	/// <summary>
	/// An exception to be thrown by <see cref="ProgressNotificationForm"/> dependent code when
	/// the user clicks the Cancel button.
	/// </summary>
	public class ProgressAbortException : BaseException {
		/// <summary>
		/// The public constructors capture the caller's assembly here. Calling GetCallingAssembly
		/// inside the internal constructor would return this assembly instead. Every instance logs
		/// its message as information when it is created.
		/// </summary>
		public ProgressAbortException () : this ("PROGRESS ABORTED BY USER", null, Assembly.GetCallingAssembly (), true) {
		}

		public ProgressAbortException (string message) : this (message, null, Assembly.GetCallingAssembly (), true) {
		}

		public ProgressAbortException (string message, Exception inner) : this (message, inner, Assembly.GetCallingAssembly (), true) {
		}

		internal ProgressAbortException (string message, Exception inner, Assembly callingAssembly, bool logThis) : base (message, inner) {
			Initialize (callingAssembly);
			if (logThis) {
				Logging.Log (null, this.Message, LoggingType.Information);
			}
		}
	}
}
