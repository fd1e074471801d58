using System.Threading;

namespace Brivelin.PrilaZo.Threading
{
	/// <summary>
	/// Data that a ThreadBase shares with its controllers.
	/// </summary>
	public class ThreadBaseData : SharedData
	{
		private	StatusTickEventArgs _LastStatus = new StatusTickEventArgs(ThreadBaseState.Unknown); // last status object fired..
		private	ManualResetEvent	_SignalStopRequest = new ManualResetEvent(false); // signaled when a stop is requested..
		private	ManualResetEvent	_SignalStopAcknowledge = new ManualResetEvent(false); // signaled when the thread has stopped..

		public ThreadBaseData()
		{
			// do nothing
		}

		/// <summary>
		/// Set this event to signal to the ThreadBase that you wish it to stop operations at the next possible opportunity
		/// </summary>
		public	ManualResetEvent SignalStopRequest
		{
			get { return this._SignalStopRequest; }
		}

		public	ManualResetEvent SignalStopAcknowledge
		{
			get { return this._SignalStopAcknowledge; }
		}

		/// <summary>
		/// Last StatusTickEventArgs fired
		/// </summary>
		public	StatusTickEventArgs LastStatus 
		{
			get 
			{
				ReadLock();

				StatusTickEventArgs result = this._LastStatus;

				ReadRelease();

				return result; 
			}

			set 
			{
				WriteLock();

				this._LastStatus = value;

				WriteRelease();
			}
		}
	}
}
