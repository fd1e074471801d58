/*
 * Loads one manifest resource when the class is first used, decodes it with ResourceDecoder into
 * data, and serves strings from it by offset. Each entry is a length prefix followed by UTF-16
 * bytes.
 */
using System;
using System.Reflection;
using System.Text;
using System.IO;

namespace StringProtection {
	internal class StringTable {
		internal static readonly byte[] data;
		static StringTable () {
			if (data == null) {
				String resourceName = "Q3lHVUkk";
				byte[] nameBytes = Convert.FromBase64String(resourceName);
				resourceName = Encoding.UTF8.GetString(nameBytes, 0, nameBytes.Length);
				// If the resource is absent, data stays null and Get returns "#" plus the offset.
				Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName);
				// The blob is not in the sources: with no stream there is nothing to decode.
				if (stream != null) data = ResourceDecoder.Decode(97L, stream);
			}
		}
		internal static String Get(int offset) {
			if (data == null) return "#" + offset;
			int length = 0;
			// The length prefix is 1, 2 or 4 bytes, chosen by the top bits of the first byte. 0x05
			// gives 5, and 0x81 0x02 gives (0x01 << 8) | 0x02 = 258. A first byte with both top
			// bits set starts a 4-byte length.
			if ((data[offset] & 0x80) == 0) {
				length = data[offset]; offset++;
			}
			else if ((data[offset] & 0x40) == 0) {
				length = (data[offset] & ~0x80) << 8;
				length |= data[offset + 1]; offset += 2;
			}
			else {
				length = (data[offset] & ~0xC0) << 24;
				length |= data[offset + 1] << 16;
				length |= data[offset + 2] << 8;
				length |= data[offset + 3]; offset += 4;
			}
			if (length < 1) {
				return String.Empty;
			}
			else {
				// length counts bytes, not characters, so 10 bytes give 5 characters. Interning
				// returns one shared instance for each distinct text.
				String text = Encoding.Unicode.GetString(data, offset, length); 
				return String.Intern(text);
			}
		}
	}
}
