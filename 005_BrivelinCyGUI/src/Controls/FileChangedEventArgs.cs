/*
 * Immutable event data naming a changed file plus a flag, created only within this assembly
 * through its internal constructors.
 */
using System;

namespace Brivelin.CyGUI.Controls
{
	public class FileChangedEventArgs : EventArgs
	{
		private readonly string _filename = String.Empty;

		private readonly bool _useObjectSize;

		/// <summary>
		/// This form leaves UseObjectSize false.
		/// </summary>
		internal FileChangedEventArgs(string filename)
		{
			_filename = filename;
		}

		internal FileChangedEventArgs(string filename, bool useObjSize)
		{
			_filename = filename;
			_useObjectSize = useObjSize;
		}

		public string FileName { get { return _filename; } }

		public bool UseObjectSize { get { return _useObjectSize; } }
	}
}
