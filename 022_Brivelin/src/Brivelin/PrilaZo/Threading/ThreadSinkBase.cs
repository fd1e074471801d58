using System;
using System.Threading;
using System.Windows.Forms;

namespace Brivelin.PrilaZo.Threading
{
	/// <summary>
	/// Runs a ThreadBase on its own thread and passes its status ticks on to the listeners of the
	/// derived sink.
	/// </summary>
	public abstract class ThreadSinkBase
	{
		/// <summary>
		/// How long a sink waits for its thread to stop after the progress data was aborted.
		/// </summary>
		protected int abortTerminateTimeout = 1000;

		private readonly ThreadBase _BaseThread;
		private Thread _Thread;

		protected ThreadSinkBase(ThreadBase baseThread)
		{
			this._BaseThread = baseThread;
			if (baseThread != null)
				baseThread.eventStatusTick += new StatusTickHandler(this.FireStatusTick);
		}

		public ThreadBase BaseThread
		{
			get { return this._BaseThread; }
		}

		public StatusTickEventArgs LastStatus
		{
			get { return this._BaseThread.BaseData.LastStatus; }
		}

		/// <summary>
		/// Starts the worker on a background thread.
		/// </summary>
		public void Start()
		{
			this._Thread = new Thread(new ThreadStart(this._BaseThread.RunOuter));
			this._Thread.IsBackground = true;
			this._Thread.Start();
		}

		/// <summary>
		/// Asks the worker to stop and waits up to timeout ms for it; a worker that does not stop
		/// in time is aborted.
		/// </summary>
		public void Terminate(int timeout)
		{
			this._BaseThread.BaseData.SignalStopRequest.Set();
			if (this._Thread == null || !this._Thread.IsAlive)
				return;
			if (!this._BaseThread.BaseData.SignalStopAcknowledge.WaitOne(timeout, false) && Thread.CurrentThread != this._Thread)
				this._Thread.Abort();
		}

		/// <summary>
		/// Stops the worker: the same as Terminate.
		/// </summary>
		public void Abort(int timeout)
		{
			Terminate(timeout);
		}

		public abstract void FireStatusTick(StatusTickEventArgs args);

		/// <summary>
		/// Calls the listener on the thread of its control (without waiting), or directly when the
		/// control needs no marshalling.
		/// </summary>
		protected static void DoEvent(Control ownerForm, StatusTickHandler ownerDelegate, StatusTickEventArgs args)
		{
			if (ownerForm.InvokeRequired)
				ownerForm.BeginInvoke(ownerDelegate, new object[] { args });
			else
				ownerDelegate(args);
		}
	}
}
