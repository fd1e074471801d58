/*
 * Forwards a ThreadBase's status ticks to any number of listeners, each a Control and handler pair
 * held as an _OnKey in a list guarded by the SharedData lock. Add and remove take the write lock
 * and fan-out takes the read lock. On abort every listener is dropped, so the same tick reaches
 * none of them. Errors in these methods are logged, not thrown.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Threading;

namespace Brivelin.PrilaZo.Threading
{
	public class ThreadSinkExData : SharedData
	{
		public	ArrayList		listenerList;

		public ThreadSinkExData()
		{
			listenerList = new ArrayList();
		}
	}

	/// <summary>
	/// Thread sink that forwards status ticks to several listeners.
	/// </summary>
	public class ThreadSinkEx : ThreadSinkBase, IMultiListenerSink
	{
		private	ThreadSinkExData	_	=	new ThreadSinkExData();

		public	ThreadSinkEx(ThreadBase baseThread) : base(baseThread) {}
		
		public void AddListener(Control ownerForm, StatusTickHandler ownerDelegate)
		{
			try
			{
				_.WriteLock();
				// Duplicates are not checked, so the same pair can be added and then notified
				// twice.
				int i = _.listenerList.Add(new _OnKey(ownerForm, ownerDelegate));
				_.WriteRelease();
			}
			catch (Exception ex)
			{
				Logging.Log(this, "ThreadSinkEx.AddListener:- {0}", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}

		public	void RemoveListener(Control ownerForm, StatusTickHandler ownerDelegate)
		{
			try
			{
				_.WriteLock();
				_OnKey thisKey = new _OnKey(ownerForm, ownerDelegate);
				int index;
				// Repeats until IndexOf finds no match, because Add allows duplicate entries and
				// Equals can match several different entries.
				do
				{
					index = _.listenerList.IndexOf(thisKey);
					if (index != -1)
						_.listenerList.RemoveAt(index);
				}
				while (index != -1);
				_.WriteRelease();
			}
			catch (Exception ex)
			{
				Logging.Log(this, "ThreadSinkEx.RemoveListener:- {0}", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}


		/// <summary>
		/// Empties the list on abort, so FireStatusTick then iterates over nothing.
		/// </summary>
		private	void	ClearListener()
		{
			try
			{
				_.WriteLock();
				_.listenerList.Clear();
				_.WriteRelease();
			}
			catch (Exception ex)
			{
				Logging.Log(this, "ThreadSinkEx.ClearListener:- {0}", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}	

		public override void FireStatusTick(StatusTickEventArgs args)
		{
			try
			{
				IProgressDataProvider provider = this.BaseThread as IProgressDataProvider;
				if (provider != null)
				{
					if (provider.ProgressData.Aborted)
					{
						ClearListener();
						Terminate(abortTerminateTimeout);
					}
				}

				_.ReadLock();
				try
				{
					// The read lock makes concurrent AddListener or RemoveListener calls wait
					// until the enumeration finishes.
					foreach (_OnKey key in _.listenerList)
						ThreadSinkBase.DoEvent(key.form, key.OnDel, args);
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
				Logging.Log(this, "ThreadSink.FireStatusTick: {0}", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}
	
		internal struct _OnKey
		{
			public	Control form;
			public	StatusTickHandler OnDel;

			public _OnKey(Control form, StatusTickHandler OnDel)
			{
				this.form = form;
				this.OnDel = OnDel;
			}
			
			/// <summary>
			/// The form must be equal. If either delegate is null, the form alone decides. For
			/// example, with listeners (F,a), (F,b) and (G,a), RemoveListener(F, null) removes the
			/// first two.
			/// </summary>
			public override bool Equals(object other)
			{
				bool retval = false;
				if (this.form.Equals(((_OnKey)other).form))
				{
					if (this.OnDel != null && ((_OnKey)other).OnDel != null)
					{
						if (((_OnKey)other).OnDel == this.OnDel)
							retval = true;
					}
					else retval = true;
				}
				return retval;
			}

			public override int GetHashCode()
			{
				return this.form.GetHashCode() ^ this.OnDel.GetHashCode();
			}
		}
	}
}
