using System.IO;
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using Microsoft.Win32.SafeHandles;
using Brivelin.PrilaZo.Win32;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Provides an implementation of I/O pipes (see <see cref="NamedPipeServer"/> and <see cref="NamedPipeClient"/> respectively)
	/// using unmanaged WIN32 API calls to provide greater flexiblitiy compared to the built-in Framework classes.
	/// </summary>
	public class ManagedPipe : IDisposable
	{
		/// <summary>
		/// The pipe type (client or server).
		/// </summary>
		public enum ManagedPipeType
		{
			/// <summary>
			/// A client pipe object.
			/// </summary>
			Client,

			/// <summary>
			/// A server pipe object.
			/// </summary>
			Server
		}

		/// <summary>
		/// The mode if the pipe does not have any data ready to read.
		/// </summary>
		public enum BlockingMode
		{
			/// <summary>
			/// Wait until the operation is completed.
			/// </summary>
			Wait,

			/// <summary>
			/// Return without waiting the operation is completed.
			/// </summary>
			NoWait
		}

		/// <summary>
		/// Owns the pipe handle; the reader and writer streams wrap the same raw handle without
		/// owning it, so only this field closes it.
		/// </summary>
		private SafeFileHandle _handle;
		private TextReader _reader;
		private System.IO.TextWriter _writer;
		private bool _disposed;
		private string _name;
		private ManagedPipeType _type;
		private BlockingMode _blockingMode;
		private uint _bufferSize;

		/// <summary>
		/// Creates a managed pipe, it is either a pipe server or client. A server
		/// must be explicitly told explicitly when it has a client attached to it
		/// using the <see cref="WaitForClientToConnect()"/> method. See
		/// <see cref="NamedPipeClient"/> and <see cref="NamedPipeServer"/> respectively
		/// </summary>
		/// <param name="name">The name of the pipe</param>
		/// <param name="type">The pipe type</param>
		/// <param name="blockingMode">If the pipe does not have any data ready to read this determines the mode used for the operation</param>
		/// <param name="bufferSize">How many bytes are going to be used for reading and writing the pipe</param>
		public ManagedPipe(string name, ManagedPipeType type, BlockingMode blockingMode, uint bufferSize)
		{
			// Stays null until Open succeeds, which is what Send and Receive test to reject use of
			// an unopened or disposed pipe.
			_handle = null;
			_disposed = false;
			_name = name;
			_type = type;
			_blockingMode = blockingMode;
			_bufferSize = bufferSize;
		}

		/// <summary>
		/// The name of the pipe.
		/// </summary>
		public string Name
		{
			get { return _name; }
		}

		/// <summary>
		/// The type of pipe.
		/// </summary>
		public ManagedPipeType Type
		{
			get { return _type; }
		}

		/// <summary>
		/// The blocking mode of the pipe.
		/// </summary>
		public BlockingMode PipeBlockingMode
		{
			get { return _blockingMode; }
		}

		/// <summary>
		/// How many bytes does the pipe use for buffering during read/write operations.
		/// </summary>
		public uint BufferSize
		{
			get { return _bufferSize; }
		}

		/// <summary>
		/// Disposes the object freeing up any unmanaged resources that have been left open.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Only the disposing path releases anything; from the finalizer the reader, writer and
		/// handle are left to their own finalization.
		/// </summary>
		private void Dispose(bool disposing) 
		{
			if(!_disposed)
			{
				if(disposing) 
				{
					// Reader and writer are closed before the handle because their FileStreams
					// were built over it with ownership off.
					if(_reader != null) 
					{
						_reader.Close();
						_reader.Dispose();
					}

					if(_writer != null)
					{
						_writer.Close();
						_writer.Dispose();
					}

					if(_handle != null)
					{
						_handle.Close();
						_handle.Dispose();
						// Nulling the handle makes a later Send or Receive throw
						// InvalidOperationException instead of touching a closed handle.
						_handle = null;
					}
				}

				_disposed = true;
			}
		}

		/// <summary>
		/// Releases the unmanaged resources used by the ManagedPipe.
		/// </summary>
		~ManagedPipe() 
		{
			Dispose(false);
		}

		/// <summary>
		/// Prepares the pipe for use.
		/// </summary>
		public void Open()
		{
			// A server only reads and a client only writes, so each pipe is one-way and only one
			// of reader or writer is ever set.
			if(_type == ManagedPipeType.Server)
			{
				CreateServer();
				// The SafeFileHandle is created with ownsHandle false so closing the StreamReader
				// does not close the handle held in _handle.
				_reader = new StreamReader(new FileStream(new SafeFileHandle(_handle.DangerousGetHandle(), false), FileAccess.Read));
			}
			else
			{
				CreateClient();
				// As with the server, the writer's stream does not own the handle; Dispose closes
				// it once through _handle.
				_writer = new StreamWriter(new FileStream(new SafeFileHandle(_handle.DangerousGetHandle(), false), FileAccess.Write));
			}
		}

		/// <summary>
		/// Sends a line (delimited by the '\r\n' pair) to the pipe.
		/// </summary>
		/// <param name="message">The line to send</param>
		public void Send(string message)
		{
			if(_handle == null)
			{
			    throw new InvalidOperationException(ResourceHelper.GetString ("IOManagedPipePipeIsClosed"));
			}
			_writer.WriteLine(message);
			// Flush sends the line right away; without it the StreamWriter could hold the text in
			// its buffer and the server would not see it.
			_writer.Flush();
		}

		/// <summary>
		/// Receives a line (delimited by the '\r\n' pair) from the pipe.
		/// </summary>
		/// <returns>The string read from the pipe</returns>
		public string Receive()
		{
			if(_handle == null)
			{
                throw new InvalidOperationException(ResourceHelper.GetString("IOManagedPipePipeIsClosed"));
			}
			// ReadLine returns null once the writing end has closed and no more data remains.
			return _reader.ReadLine();
		}

		/// <summary>
		/// Waits indefinitively for a client (another process) to connect to a named
		/// pipe and communicate with the current one. This method must be called
		/// before any messages can be exchanged via the pipe when the server
		/// is setup.
		/// </summary>
		public void WaitForClientToConnect()
		{
			if(_type != ManagedPipeType.Server)
			{
                throw new InvalidOperationException(ResourceHelper.GetString("IOManagedPipeConnectionsOnlyAllowedForServerTypes"));
			}

			// A failed connect is reported with the Win32 error; a client that connected before
			// this call, even one that has already closed its end, is treated as connected.
			int res = Kernel32Api.ConnectNamedPipe(_handle, IntPtr.Zero);
			if(res == 0)
			{
				int err = Marshal.GetLastWin32Error();
				if(err != 535 && err != 232) // ERROR_PIPE_CONNECTED, ERROR_NO_DATA
				{
					throw new Win32Exception(err);
				}
			}
		}

		/// <summary>
		/// Disconnects a named pipe client from the current server object.
		/// </summary>
		public void DisconnectClient()
		{
			if(_type != ManagedPipeType.Server)
			{
                throw new InvalidOperationException(ResourceHelper.GetString("IOManagedPipeOperationOnlyAllowedForServerTypes"));
			}

			// After a disconnect the same server handle can be passed to WaitForClientToConnect
			// again for the next client.
			int res = Kernel32Api.DisconnectNamedPipe(_handle);
		}

		/// <summary>
		/// Creates a named pipe object with the pipe's parameters, if any of the
		/// operations is not successful an exception is thrown containing the
		/// Win32 API last error code.
		/// </summary>
		protected void CreateServer()
		{
			// create the pipe object in memory
            uint pipeMode;
            // In Wait mode reads block until data arrives; NoWait makes ReadFile return at once
            // when the pipe is empty.
            if (_blockingMode == BlockingMode.Wait)
            {
                pipeMode = 0;
            }
            else
            {
                // PIPE_NOWAIT
                pipeMode = 1;
            }
			// Inbound access means the server can only read, which matches the StreamReader that
			// Open builds.
			_handle = Kernel32Api.CreateNamedPipe(ResourceHelper.GetString("IOManagedPipePipePathPrefix") + _name,
                1, // PIPE_ACCESS_INBOUND
				pipeMode,
				Kernel32Api.PIPE_UNLIMITED_INSTANCES,
				_bufferSize,
				_bufferSize,
				0,
				IntPtr.Zero);

			if(_handle.IsInvalid)
			{
				// The last Win32 error must be read right after the failed call, before any other
				// API call can overwrite it.
				throw new Win32Exception( Marshal.GetLastWin32Error() );
			}
		}

		/// <summary>
		/// Connects to an existing named pipe for writing
		/// using the pipe's parameters, if any of the operations is not
		/// successful an exception is thrown containing the
		/// Win32 API last error code.
		/// </summary>
		protected void CreateClient()
		{
			// create the pipe object in memory
			_handle = Kernel32Api.CreateFile(ResourceHelper.GetString("IOManagedPipePipePathPrefix") + _name,
				Kernel32Api.GENERIC_WRITE,
				0,
				IntPtr.Zero,
				Kernel32Api.OPEN_EXISTING,
				0,
				IntPtr.Zero);

			// An invalid handle here usually means no server has created the pipe yet, since
			// OPEN_EXISTING does not create it.
			if(_handle.IsInvalid)
			{
				throw new Win32Exception( Marshal.GetLastWin32Error() );
			}
		}
	}
}
