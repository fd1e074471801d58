// stand-in: the keys of the part's string resources (not had); each key is its own name, read
// through ResourceHelper.GetString. The drop-mode flags are the .cyg file's (CygFile.CYG_GEO_DROP_*).
using System;

namespace Brivelin.MeltaBex
{
	internal static class StaticKeys
	{
		internal const string FileTypeDescriptionCygAllInOne = "FileTypeDescriptionCygAllInOne";
		/// <summary>The file name extension of the .cyg format.</summary>
		internal const string FileExtensionCygAllInOne = "cyg";
		internal const string GI_EXN_STREAM_NOT_NULLABLE = "GI_EXN_STREAM_NOT_NULLABLE";
		internal const string GI_LD_CYG_ERR = "GI_LD_CYG_ERR";

		/// <summary>Scene node drop mode flags as stored in a .cyg geometry header.</summary>
		[Flags]
		internal enum SNDM : uint
		{
			Fixed = 1U << 0,
			OnFloor = 1U << 1,
			OnCeiling = 1U << 2,
			NoDrop = 1U << 3,
		}
	}
}
