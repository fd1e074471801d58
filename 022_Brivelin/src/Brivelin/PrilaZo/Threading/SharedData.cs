using System.Threading;

namespace Brivelin.PrilaZo.Threading
{
	/// <summary>
	/// Base of data shared between a worker thread and its listeners: one lock (re-entrant, so a
	/// reader on the same thread may also write) and locked copy/set helpers for single fields.
	/// </summary>
	public class SharedData
	{
		private readonly object _Lock = new object();

		public SharedData()
		{
			// do nothing
		}

		public void ReadLock()
		{
			Monitor.Enter(this._Lock);
		}

		public void ReadRelease()
		{
			Monitor.Exit(this._Lock);
		}

		public void WriteLock()
		{
			Monitor.Enter(this._Lock);
		}

		public void WriteRelease()
		{
			Monitor.Exit(this._Lock);
		}

		protected T LockedCopy<T>(ref T field)
		{
			ReadLock();
			T result = field;
			ReadRelease();
			return result;
		}

		protected void LockedSet<T>(ref T field, ref T value)
		{
			WriteLock();
			field = value;
			WriteRelease();
		}
	}
}
