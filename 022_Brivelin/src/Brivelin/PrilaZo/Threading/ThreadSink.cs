/*
 * Forwards a ThreadBase's status ticks to one listener, a Control paired with a handler, stored in
 * a SharedData object under its reader/writer lock. SetListener and ClearListener replace the pair
 * under the write lock. Each tick first checks the thread's progress data for an abort, then
 * delivers through ThreadSinkBase.DoEvent.
 */
using System;
using System.Windows.Forms;
using System.Threading;

namespace Brivelin.PrilaZo.Threading
{
	public class ThreadSinkData : SharedData
	{
		public	Control				ownerForm;
		public	StatusTickHandler	ownerDelegate;

		public ThreadSinkData()
		{
			// do nothing
		}
	}

	/// <summary>
	/// Thread sink that forwards status ticks to a single listener.
	/// </summary>
	public class ThreadSink : ThreadSinkBase, ISingleListenerSink
	{
		private	ThreadSinkData	_	=	new ThreadSinkData();

		public	ThreadSink(ThreadBase baseThread) : base(baseThread) {}
		public	void SetListener(Control ownerForm, StatusTickHandler	ownerDelegate)
		{
			_.WriteLock();
			_.ownerForm = ownerForm;
			_.ownerDelegate = ownerDelegate;
			_.WriteRelease();
		}

		public void ClearListener()
		{
			_.WriteLock();
			_.ownerForm = null;
			_.ownerDelegate = null;
			_.WriteRelease();
		}

		public override void FireStatusTick(StatusTickEventArgs args)
		{
			try
			{
				IProgressDataProvider provider = this.BaseThread as IProgressDataProvider;

				if (provider != null)
				{
					// The listener is cleared before terminating, so the tick that detects the
					// abort is not delivered.
					if (provider.ProgressData.Aborted)
					{
						ClearListener();
						Terminate(abortTerminateTimeout);
					}
				}

				// The read lock is held through delivery so SetListener or ClearListener cannot
				// swap the pair mid-call.
				_.ReadLock();
				try
				{
					if (_.ownerForm != null 
						&& _.ownerDelegate != null)
							ThreadSinkBase.DoEvent(_.ownerForm, _.ownerDelegate, args);
				}
				finally
				{
					_.ReadRelease();
				}

				// give up rest of this thread-sink's timeslice to give more time to the Controller.
				System.Threading.Thread.Sleep(0);
			}
			catch (Exception ex)
			{
				// Failures are logged and not rethrown, so the calling thread keeps running.
				Logging.Log(this, "ThreadSink.FireStatusTick: {0}", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}
	}
}
