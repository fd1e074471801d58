/*
 * Runs a subclass's Run method under a stop-request protocol and records status for observers.
 * RunOuter sets Running, calls Run, then records Stopped with an exit code chosen by how Run
 * ended. Run stops early only if it calls Wait or CheckForStopEvent, which throw once
 * SignalStopRequest is set. FireStatusTick stores the last status and invokes the handlers
 * attached through the lock-free event.
 */
using System.Threading;

namespace Brivelin.PrilaZo.Threading
{
	public class	StopRequestException : BaseException
	{
		public StopRequestException() : base("Stop request received") {}
	}

	/// <summary>
	/// Base for all threading model.
	/// </summary>
	public abstract class	ThreadBase
	{
		private ThreadBaseData	_ = new ThreadBaseData();
		private	StatusTickHandler _FireThis;
		protected	ThreadBase()	 {}
		public	event	StatusTickHandler eventStatusTick 
		{ 
			// Retries until no other thread changed _FireThis between the read and the swap, so
			// concurrent adds and removes do not lose handlers.
			add    { StatusTickHandler prevHandler; do { prevHandler = _FireThis;} while (prevHandler != Interlocked.CompareExchange(ref _FireThis, prevHandler + value, prevHandler)); } 
			remove { StatusTickHandler prevHandler; do	{ prevHandler = _FireThis;	} while (prevHandler != Interlocked.CompareExchange(ref _FireThis, prevHandler - value, prevHandler)); }
		}
		
		protected void	CheckForStopEvent()
		{
			// A zero timeout polls the stop signal without blocking.
			Wait(0);
		}

		public	ThreadBaseData BaseData 
		{
			get { return this._; }
		}

		public	virtual	void RunOuter()
		{
			try
			{
				this._.LastStatus = new StatusTickEventArgs(ThreadBaseState.Running);
				int retval = Run();	// inner execution..

				this._.LastStatus = new StatusTickEventArgs(ThreadBaseState.Stopped, retval);
			}
			catch (StopRequestException)
			{
				this._.LastStatus = new StatusTickEventArgs(ThreadBaseState.Stopped, StatusTickEventArgs.StopExit);
			}
			catch (ThreadAbortException)
			{
				this._.LastStatus = new StatusTickEventArgs(ThreadBaseState.Stopped, StatusTickEventArgs.AbortExit);
			}
			catch (System.Exception)
			{
				this._.LastStatus = new StatusTickEventArgs(ThreadBaseState.Stopped);
				throw;
			}
			finally
			{
				// Set in finally so a caller waiting for the acknowledgement is released however
				// Run ends, including a rethrown exception.
				this._.SignalStopAcknowledge.Set();
			}
		}
		
		/// <summary>
		/// Waits a specified amount of time and checks for a stop request. Will throw an exception is a request is found.
		/// </summary>
		protected void Wait(int timeToWait)
		{
			if (this._.SignalStopRequest.WaitOne(timeToWait, false))
				throw new StopRequestException();
		}

		protected	void	FireStatusTick(ThreadBaseState state)
		{
			StatusTickEventArgs args = new StatusTickEventArgs(state);
			FireStatusTick(args);
		}

		protected	void	FireStatusTick(ThreadBaseState state, int exitCode)
		{
			StatusTickEventArgs args = new StatusTickEventArgs(state, exitCode);
			FireStatusTick(args);
		}

		protected	void	FireStatusTick(StatusTickEventArgs args)
		{
			this._.LastStatus = args;
			// The local copy keeps a concurrent remove from nulling the delegate between the check
			// and the call.
			StatusTickHandler handler = this._FireThis;
			if (handler != null)
				handler(args);
		}

		public	abstract	int		Run();
	}
}
