/*
 * Loads a byte table from an embedded resource once, in the static constructor, and returns
 * strings from it by offset. The other files get their fixed text by calling L with a constant
 * offset. Each entry is a length prefix followed by UTF-16 bytes.
 */
namespace A
{
    using System;
    using System.IO;
    using System.Reflection;
    using System.Text;

    internal class UA
    {
        internal static readonly byte[] data;

        static UA()
        {
            if (data == null)
            {
                string resourceName = "Q3lDb3JlJA==";
                byte[] nameBytes = Convert.FromBase64String(resourceName);
                resourceName = Encoding.UTF8.GetString(nameBytes, 0, nameBytes.Length);
                Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName);
                data = QA.L(97L, stream);
            }
        }

        public UA()
        {
        }

        /// <summary>
        /// The top bits of the first byte set the prefix size: 0xxxxxxx is one byte (0–127),
        /// 10xxxxxx is two bytes, 11xxxxxx is four. For example, 0x81 0x04 gives
        /// (0x01&lt;&lt;8)|0x04 = 260 bytes, which is 130 characters starting at offset+2.
        /// </summary>
        internal static string L(int offset)
        {
            // With no table loaded, the offset comes back after a '#' instead of causing an
            // exception.
            if (data == null) return "#" + offset;
            int length;
            if ((data[offset] & 0x80) == 0)
            {
                length = data[offset];
                offset++;
            }
            else if ((data[offset] & 0x40) == 0)
            {
                length = (data[offset] & 0x7F) << 8;
                length |= data[offset + 1];
                offset += 2;
            }
            else
            {
                length = (data[offset] & 0x3F) << 24;
                length |= data[offset + 1] << 16;
                length |= data[offset + 2] << 8;
                length |= data[offset + 3];
                offset += 4;
            }
            if (length < 1)
            {
                return string.Empty;
            }
            string text = Encoding.Unicode.GetString(data, offset, length);
            // Interning makes repeated lookups of one offset share a single string instance.
            return string.Intern(text);
        }
    }
}
