using System;
using System.IO;
using System.Text;
using System.Reflection;
namespace Brivelin.CyCatalog
{
	/// <summary>Reads interned strings from the embedded string table.</summary>
    internal class StringTable
    {
        internal static readonly byte[] s_aData; static StringTable()
        { if (s_aData == null) { 
			string strResourceName = "Q3lDYXRhbG9nJA=="; byte[] aNameBytes = Convert.FromBase64String(strResourceName);
			strResourceName = Encoding.UTF8.GetString(aNameBytes, 0, aNameBytes.Length); Stream cStream = Assembly.GetExecutingAssembly().GetManifestResourceStream(strResourceName);
		// The blob is not in the sources: with no stream there is nothing to decode.
		// The table is loaded once by the static constructor. Every Get call reads from this same
		// array.
		if (cStream != null) s_aData = A.KP.L(97L, cStream); } } public StringTable() { } internal static string Get(int nOffset)
        {   if (s_aData == null) return "#" + nOffset;
            int nLength = 0;
            // Each entry starts with a length prefix. A clear top bit means a one-byte length of 0
            // to 127.
            if ((s_aData[nOffset] & 0x80) == 0)
            { nLength = s_aData[nOffset]; nOffset += 1; }
            else if ((s_aData[nOffset] & 0x40) == 0) { nLength = (s_aData[nOffset] & ~0x80) << 8;
                nLength |= s_aData[nOffset + 1]; nOffset += 2;
            } else { nLength = (s_aData[nOffset] & ~0xc0) << 24;nLength |= s_aData[nOffset + 1] << 16; nLength |= s_aData[nOffset + 2] << 8;
                nLength |= s_aData[nOffset + 3]; nOffset += 4;
            }   if (nLength < 1) { return string.Empty; }
            // The length counts bytes of UTF-16 text, so 260 bytes give 130 characters. Interning
            // makes equal entries share one instance.
            string value = Encoding.Unicode.GetString(s_aData, nOffset, nLength); return string.Intern(value);
        }
    }
}
