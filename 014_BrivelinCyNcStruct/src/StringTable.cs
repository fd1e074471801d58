using System;
using System.IO;
using System.Reflection;
using System.Text;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Tabelle der Zeichenketten aus der eingebetteten Ressource.
    /// </summary>
    internal class StringTable
    {
        /// <summary>
        /// Inhalt der Ressource.
        /// </summary>
        internal static readonly byte[] data;

        /// <summary>
        /// Runs once, before the first Get. If the resource is missing, the stream is null and
        /// decoding fails.
        /// </summary>
        static StringTable()
        {
            string resourceName = "Q3lOY1N0cnVjdCQ=";
            byte[] nameBytes = Convert.FromBase64String(resourceName);
            resourceName = Encoding.UTF8.GetString(nameBytes, 0, nameBytes.Length);
            Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName);
            // The seed passed in is not used by the decoder. The blob is not in the sources: with no
            // stream there is nothing to decode.
            if (stream != null) data = ResourceDecoder.Read(97L, stream);
        }

        /// <summary>
        /// Liefert die Zeichenkette an der Position.
        /// </summary>
        /// <param name="offset">Position in der Tabelle.</param>
        /// <returns>Die Zeichenkette.</returns>
        internal static string Get(int offset)
        {
            if (data == null) return "#" + offset;
            int length = 0;
            // Length prefix, high bit clear: one byte with a length from 0 to 127. For example,
            // 0x0A means 10 bytes.
            if ((data[offset] & 0x80) == 0)
            {
                length = data[offset];
                offset += 1;
            }
            else if ((data[offset] & 0x40) == 0)
            {
                // Bits 10: a 14-bit length over two bytes. For example, 0x81 0x00 means 256 bytes.
                length = (data[offset] & ~0x80) << 8;
                length |= data[offset + 1];
                offset += 2;
            }
            else
            {
                // Bits 11: a 30-bit length over four bytes.
                length = (data[offset] & ~0xC0) << 24;
                length |= data[offset + 1] << 16;
                length |= data[offset + 2] << 8;
                length |= data[offset + 3];
                offset += 4;
            }

            if (length < 1)
                return string.Empty;

            // The length counts bytes of UTF-16 text. For example, 10 bytes give 5 characters.
            string text = Encoding.Unicode.GetString(data, offset, length);
            // Interned, so repeated lookups return the same string instance.
            return string.Intern(text);
        }
    }
}
