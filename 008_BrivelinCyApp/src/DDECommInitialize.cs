using System;

namespace Brivelin.CyApp
{
	/// <summary>
	/// Holds the program's DDE service (the Windows shell's way of handing a file to a running
	/// program) for the life of the main window. Windows' DDE library is not to be had under Mono:
	/// no service is registered, and files reach a running program through its pipe listener.
	/// </summary>
	internal sealed class DDECommInitialize : IDisposable
	{
		private bool mInitialized;

		public DDECommInitialize(bool initialize)
		{
			mInitialized = initialize;
		}

		public void Dispose()
		{
			mInitialized = false;
		}
	}
}
