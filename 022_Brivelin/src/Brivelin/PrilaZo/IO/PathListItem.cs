using System;
using System.IO;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// A <see cref="PathListItem"/> which represents every type of file system
	/// path on common platforms WINDOWS and UNIX. It may contain absolute as well
	/// as relative paths. It can be created from and converted to a relative or
	/// absolute path. 
	/// You can mark a <see cref="PathListItem"/> as network or read only path using
	/// <see cref="PathFlags"/>.
	/// </summary>
	public class PathListItem : ICloneable
	{
		private String _path;

		private PathFlags _pathFlags;

		/// <summary>
		/// Creates a new empty PathListItem.
		/// </summary>
		public PathListItem() : this(String.Empty, PathFlags.None)
		{
		}

		/// <summary>
		/// Creates a PathListItem, it is marked as network path
		/// if it appears to be a network path.
		/// </summary>
		/// <param name="path">A path</param>
		public PathListItem(String path) : this(path, PathFlags.None)
		{
			if(IsNetworkPath(path)) _pathFlags |= PathFlags.Network;
		}

		/// <summary>
		/// Creates a PathListItem with the supplied flags.
		/// </summary>
		/// <param name="path">A path</param>
		/// <param name="flags">The path flags</param>
		public PathListItem(String path, PathFlags flags)
		{
			_path = path;
			_pathFlags = flags;
		}

		/// <summary>
		/// Creates or returns a deep copy of this object.
		/// </summary>
		/// <returns>The deep copy</returns>
		public object Clone()
		{
			return new PathListItem(Path, Flags);
		}

		/// <summary>
		/// Gets/Sets the path that refers to a file system path (absolute or relative).
		/// </summary>
		public String Path
		{
			get{ return _path; }
			set
			{
				// A read-only item ignores new paths without throwing, so callers cannot tell the
				// set was dropped.
				if(FlagSet.AllFlagsSet(_pathFlags, PathFlags.ReadOnly)) return; // Fail silently
				_path = value;
				// Setting a path can add the Network flag but never clears it, so a stale flag
				// stays after a local path is set.
				if(IsNetworkPath(_path)) _pathFlags |= PathFlags.Network;							  
			}
		}

		/// <summary>
		/// Gets/Sets the type of file system path as <see cref="PathListItem"/>.
		/// </summary>
		public PathFlags Flags
		{
			get{ return _pathFlags; }
			set{ _pathFlags = value; }
		}

		/// <summary>
		/// Gets/Sets whether this <see cref="PathListItem"/> is a read only
		/// path and cannot be changed afterwards.
		/// </summary>
		public bool IsReadOnly
		{
			get{ return PathFlags.ReadOnly == (_pathFlags & PathFlags.ReadOnly); }
			set
			{
				if(value) _pathFlags |= PathFlags.ReadOnly;
				else      _pathFlags &= ~PathFlags.ReadOnly;									  
			}
		}

		/// <summary>
		/// Gets/Sets whether this <see cref="PathListItem"/> is a network
		/// path. Network paths must be absolute paths.
		/// </summary>
		public bool IsNetwork
		{
			get{ return PathFlags.Network == (_pathFlags & PathFlags.Network); }
			set
			{
				if(value) _pathFlags |= PathFlags.Network;
				else      _pathFlags &= ~PathFlags.Network;									   
			}
		}

		/// <summary>
		/// Convert the supplied relative file system path to a valid
		/// absolute file system path using this <see cref="PathListItem"/>.
		/// </summary>
		/// <param name="relativePath">The relative file system path</param>
		/// <returns>An absolute file system path or NULL if the relative path cannot be expanded to an absolute one using this pathlistitem</returns>
		public String GetAbsolutePath(String relativePath)
		{
			if(_path == null || relativePath == null) return null;
			String absPath = null;
			// Only paths starting with the relative marker character are expanded; any other path
			// comes back unchanged.
			if(!IsRelativePath(relativePath)) return relativePath;
			// Network roots are joined as text without a File.Exists check, so a network result is
			// returned even if the file is missing.
			if(IsNetwork)
			{
				absPath = (String)_path.Clone();
				if(!absPath.EndsWith(@"\")) absPath = absPath + @"\";
				// Remove(0, 1) drops the marker character, then any separator right after it, so
				// marker plus \a.txt under \\srv\x becomes \\srv\x\a.txt.
				absPath = absPath + RemoveLeadingSeperatorChar(relativePath.Remove(0, 1));										 
				return absPath;
			}
			absPath = System.IO.Path.Combine(_path, RemoveLeadingSeperatorChar(relativePath.Remove(0,1)));
			// A local root only counts when the combined file exists, letting PathList go on to
			// the next root.
			if(File.Exists(absPath))
				return absPath;
			return null;			
		}
	  
		/// <summary>
		/// Convert the supplied absolute file system path to a valid
		/// relative file system path using this <see cref="PathListItem"/>.
		/// </summary>
		/// <param name="filePath">An absolute file system path</param>
		/// <returns>A relative file system path or NULL if the absolute path cannot be relativized using this pathlistitem</returns>
		public String GetRelativePath(String filePath)
		{
			if(_path == null || filePath == null) return null;
			// The prefix test ignores case and requires a separator boundary, so root
			// C:\data does not match C:\database\f.
			if(filePath.Length < _path.Length) return null;
			if(String.Compare(filePath.Substring(0, _path.Length), _path, true) == 0)
			{
				String relativePath = filePath.Substring(_path.Length, filePath.Length - _path.Length);
				if(relativePath.Length > 0 && _path.Length > 0 && !IsSeperatorChar(relativePath[0]) &&
					!IsSeperatorChar(_path[_path.Length - 1])) return null;
				// The result is the marker character joined with the remainder, the form
				// GetAbsolutePath turns back into a full path.
				return System.IO.Path.Combine( new String(GlobalConfig.RelativePathAsteriskChar, 1), RemoveLeadingSeperatorChar(relativePath));
			}
			return null;
		}  

		/// <summary>
		/// Returns the subpath contained in this <see cref="PathListItem"/> 
		/// assuming 'basePath' is part of this <see cref="PathListItem"/>.
		/// </summary>
		/// <param name="basePath">A basepath that should be part of this <see cref="PathListItem"/></param>
		/// <returns>A subpath or NULL if none was found</returns>
		public String GetSubPath(String basePath)
		{
			if(_path == null || basePath == null) return null;
			if(_path.Length < basePath.Length) return null;
			// Case-insensitive prefix match at a separator boundary like GetRelativePath; the
			// leading separator of the rest is removed.
			if(String.Compare(_path.Substring(0, basePath.Length), basePath, true) == 0)
			{
				String subPath = _path.Substring(basePath.Length, _path.Length - basePath.Length);
				if(subPath.Length > 0 && basePath.Length > 0 && !IsSeperatorChar(subPath[0]) &&
					!IsSeperatorChar(basePath[basePath.Length - 1])) return null;
				return RemoveLeadingSeperatorChar(subPath);
			}
			return null;			
		}

		/// <summary>
		/// Returns whether the path contains the special
		/// character for relative paths.
		/// </summary>
		/// <param name="path">A path</param>
		/// <returns>True if the path is relative, otherwise false</returns>
		public static bool IsRelativePath(String path)
		{
			if(path == null || path.Length < 1) return false;
			return path[0] == GlobalConfig.RelativePathAsteriskChar;
		}

		/// <summary>
		/// Returns the path without the leading separator char, if it has any.
		/// </summary>
		/// <param name="path">A path</param>
		/// <returns>The path without the leading separator char</returns>
		public static String RemoveLeadingSeperatorChar(String path)
		{
			if(path == null || path.Length < 1) return path;

			// Only one leading character is removed, so a path starting with two separators still
			// keeps one.
			if(IsSeperatorChar(path[0]))
				return path.Remove(0, 1);

			return path;
		}

		private static bool IsSeperatorChar(char c)
		{
			return c == System.IO.Path.DirectorySeparatorChar || 
				c == System.IO.Path.AltDirectorySeparatorChar ||
				c == System.IO.Path.VolumeSeparatorChar ||
				c == '/';
		}

		/// <summary>
		/// Returns whether the path is a network path, this means
		/// it starts with the network separator '\\' or
		/// uses a scheme like 'file://' or 'ftp://'. This function
		/// does not check the existence of the path.
		/// </summary>
		/// <param name="path">A path</param>
		/// <returns>True if the supplied path was detected as a network path, otherwise false</returns>
		public static bool IsNetworkPath(String path)
		{
			if(path == null || path.Length < 1) return false;

			if(path.StartsWith(@"\\") ||
				path.StartsWith(@"file://") ||
				path.StartsWith(@"ftp://"))
				return true;

			return false;
		}
	}
}
