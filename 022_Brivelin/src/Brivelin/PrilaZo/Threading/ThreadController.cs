using System.Collections;
using System.Collections.Generic;

namespace Brivelin.PrilaZo.Threading
{
	/// <summary>
	/// Manages a set of thread sinks.
	/// </summary>
	public class ThreadController
	{
		public ThreadController()
		{
			// Nothing.
		}

		IList<ThreadSinkBase> _ThreadSinks = new List<ThreadSinkBase>();
		public	IList<ThreadSinkBase> ThreadSinks
		{
			get { return _ThreadSinks; }
		}

		/// <summary>
		/// Determines whether if/any of the sinks added to this controller are still running
		/// </summary>
		public	bool AnyRunningThreads
		{
			get
			{
				foreach (ThreadSinkBase sink in _ThreadSinks)
					if (sink.LastStatus.IsRunning())
						return true;

				return false;
			}
		}

		/// <summary>
		/// Adds a threadsink to be managed by this controller
		/// </summary>
		/// <param name="threadSink">The sink to add</param>
		public	void AddThreadSink(ThreadSinkBase threadSink)
		{
			_ThreadSinks.Add(threadSink);
		}

		/// <summary>
		/// Terminates all threads managed by this controller
		/// </summary>
		/// <param name="timeout">Timeout value per thread</param>
		public	void TerminateAllThreads(int timeout)
		{
			foreach (ThreadSinkBase x in _ThreadSinks)
				x.Terminate(timeout);
		}
	}
}
