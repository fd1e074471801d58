using System;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// A file that could not be read or written.
	/// </summary>
	public class FileFailureException : BaseIOException
	{
	}
}
