/*
 * Declares the shell32.dll calls for getting file and folder icons, along with the flag and
 * attribute constants and the SHFILEINFO buffer they are used with. It holds no state and has only
 * static members.
 */
using System;
using System.Runtime.InteropServices;

namespace Brivelin.PrilaZo.Win32
{
	/// <summary>
	/// shell32.dll declarations: file icons and the special folder ids.
	/// </summary>
	public sealed class Shell32Api
	{
		/// <summary>
		/// Special folders, valued as the shell's folder ids (the same numbers as
		/// Environment.SpecialFolder).
		/// </summary>
		public enum ShellSpecialFolderType
		{
			Desktop = 0x00,
			MyDocuments = 0x05,
			Favorites = 0x06,
			Recent = 0x08,
			MyComputer = 0x11,
			MyNetworkPlaces = 0x13,
			Fonts = 0x14,
			Templates = 0x15,
			History = 0x22,
			MyPictures = 0x27,
			UserProfile = 0x28
		}

		/// <summary>
		/// SHGFI_* flags are ORed into uFlags. SHGFI_LARGEICON is 0, so a large icon is what you
		/// get whenever SHGFI_SMALLICON is not set. With SHGFI_USEFILEATTRIBUTES, dwFileAttributes
		/// (for example FILE_ATTRIBUTE_NORMAL) stands in for the file itself, so the path need not
		/// exist.
		/// </summary>
		public const int SHGFI_ICON = 0x000000100;
		public const int SHGFI_LINKOVERLAY = 0x000008000;
		public const int SHGFI_SELECTED = 0x000010000;
		public const int SHGFI_LARGEICON = 0x000000000;
		public const int SHGFI_SMALLICON = 0x000000001;
		public const int SHGFI_OPENICON = 0x000000002;
		public const int SHGFI_USEFILEATTRIBUTES = 0x000000010;

		public const int FILE_ATTRIBUTE_DIRECTORY = 0x00000010;
		public const int FILE_ATTRIBUTE_NORMAL = 0x00000080;

		/// <summary>
		/// CharSet.Auto matches the imports, so the fixed 260- and 80-character text fields have
		/// the same width as the native struct. Pass Marshal.SizeOf of this struct as cbFileInfo.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
		public struct SHFILEINFO
		{
			public IntPtr hIcon;
			public int iIcon;
			public uint dwAttributes;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
			public string szDisplayName;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 80)]
			public string szTypeName;
		}

		[DllImport("shell32.dll", CharSet = CharSet.Auto)]
		public static extern IntPtr SHGetFileInfo(string pszPath, int dwFileAttributes, ref SHFILEINFO psfi, int cbFileInfo, int uFlags);

		/// <summary>
		/// The two arrays receive icon handles, one per icon, up to nIcons each. The handles, like
		/// hIcon from SHGetFileInfo with SHGFI_ICON, are the caller's to free with DestroyIcon.
		/// </summary>
		[DllImport("shell32.dll", CharSet = CharSet.Auto)]
		public static extern int ExtractIconEx(string lpszFile, int nIconIndex, IntPtr[] phiconLarge, IntPtr[] phiconSmall, int nIcons);

		private Shell32Api() {}
	}
}
