using System;

namespace Brivelin.PrilaZo.Threading
{
	/// <summary>
	/// The state (and, once stopped, the exit code) that a ThreadBase reports to its sinks.
	/// </summary>
	public class StatusTickEventArgs : EventArgs
	{
		/// <summary>Exit code of a thread that stopped on a stop request.</summary>
		public const int StopExit = -1;
		/// <summary>Exit code of a thread that was aborted.</summary>
		public const int AbortExit = -2;

		private readonly ThreadBaseState _State;
		private readonly int _ExitCode;

		public StatusTickEventArgs(ThreadBaseState state) : this(state, 0) {}

		public StatusTickEventArgs(ThreadBaseState state, int exitCode)
		{
			this._State = state;
			this._ExitCode = exitCode;
		}

		public ThreadBaseState State
		{
			get { return this._State; }
		}

		public int ExitCode
		{
			get { return this._ExitCode; }
		}

		/// <summary>
		/// A thread counts as running from its first tick until it reports Stopped or Finished.
		/// </summary>
		public bool IsRunning()
		{
			return this._State != ThreadBaseState.Unknown
				&& this._State != ThreadBaseState.Stopped
				&& this._State != ThreadBaseState.Finished;
		}
	}
}
