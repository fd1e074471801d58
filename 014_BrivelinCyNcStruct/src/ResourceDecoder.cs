/*
 * Turns an embedded resource stream into a byte array, DES-decrypting and then Deflate-inflating
 * it as a header flag byte selects. Decode skips three header bytes and inverts the fourth to get
 * the flags; decrypted output becomes the input for inflation, so the two steps can chain. Results
 * are built in two static memory streams that every call shares, which is why Read wraps Decode in
 * a lock. Callers receive a separate array made by ToArray.
 */
using System;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using System.Security;
using System.Security.Cryptography;

namespace Brivelin.CyNcStruct
{
    /// <summary>
    /// Entschlüsselt und entpackt eingebettete Ressourcen.
    /// </summary>
    internal class ResourceDecoder
    {
        private static readonly object syncRoot = new object();
        /// <summary>
        /// Rewound to position zero before each use rather than reallocated.
        /// </summary>
        private static readonly MemoryStream decrypted = new MemoryStream(0);
        private static readonly MemoryStream inflated = new MemoryStream(0);

        /// <summary>
        /// Liefert das Public Key Token der Assembly.
        /// </summary>
        private static byte[] GetPublicKeyToken(Assembly assembly)
        {
            try
            {
                string fullName = assembly.FullName;
                int index = fullName.IndexOf("PublicKeyToken=");
                if (index < 0)
                    index = fullName.IndexOf("publickeytoken=");
                if (index < 0)
                    return null;

                // Fifteen is the length of "PublicKeyToken=", so index now sits on the first hex
                // digit; a leading n means the name reads "null" and the assembly has no token.
                index += 15;
                if (fullName[index] == 'n' || fullName[index] == 'N')
                    return null;

                // Sixteen hex digits form the eight-byte token; for example "0011223344556677"
                // parses to 0x0011223344556677.
                long token = long.Parse(fullName.Substring(index, 16), NumberStyles.HexNumber);
                byte[] tokenBytes = BitConverter.GetBytes(token);
                // BitConverter gives little-endian bytes on common platforms; reversing restores
                // written order, so the array starts 0x00, 0x11.
                Array.Reverse(tokenBytes);
                return tokenBytes;
            }
            catch
            {
            }
            // A parse or index failure returns null, the same as a missing token.
            return null;
        }

        /// <summary>
        /// Liest die Ressource unter Sperre.
        /// </summary>
        internal static byte[] Read(Stream input)
        {
            lock (syncRoot)
            {
                return Decode(97L, input);
            }
        }

        /// <summary>
        /// Liest die Ressource; ohne Sperre, wenn der Host diese verbietet.
        /// </summary>
        internal static byte[] Read(long seed, Stream input)
        {
            try
            {
                return Read(input);
            }
            catch (HostProtectionException)
            {
                // The same decoding, without the lock, when the host refuses synchronization.
                return Decode(97L, input);
            }
        }

        /// <summary>
        /// Entschlüsselt und entpackt den Inhalt des Streams je nach Kopfkennung.
        /// </summary>
        internal static byte[] Decode(long seed, Stream input)
        {
            Stream source = input;
            MemoryStream result = null;

            for (int i = 1; i < 4; i++)
                input.ReadByte();

            ushort flags = (ushort)input.ReadByte();
            // Bit 2 of the inverted byte selects DES decryption and bit 8 selects inflation; both
            // may be set.
            flags = (ushort)~flags;

            if ((flags & 2) != 0)
            {
                DESCryptoServiceProvider des = new DESCryptoServiceProvider();
                byte[] iv = new byte[8];
                // The header continues with an 8-byte IV followed by an 8-byte key.
                input.Read(iv, 0, 8);
                des.IV = iv;

                byte[] desKey = new byte[8];
                input.Read(desKey, 0, 8);
                bool keyEmpty = true;
                foreach (byte b in desKey)
                {
                    if (b != 0)
                    {
                        keyEmpty = false;
                        break;
                    }
                }
                // When every stored key byte is zero, the executing assembly's public key token is
                // used as the key instead.
                if (keyEmpty)
                    desKey = GetPublicKeyToken(Assembly.GetExecutingAssembly());
                des.Key = desKey;

                decrypted.Position = 0L;
                ICryptoTransform decryptor = des.CreateDecryptor();
                int blockSize = decryptor.InputBlockSize;
                byte[] outBlock = new byte[decryptor.OutputBlockSize];
                byte[] inBlock = new byte[decryptor.InputBlockSize];

                int position = (int)input.Position;
                // Whole blocks are transformed only while more than one block remains, so the last
                // block always goes to TransformFinalBlock, which applies the provider's padding
                // mode.
                while (position + blockSize < input.Length)
                {
                    input.Read(inBlock, 0, blockSize);
                    int written = decryptor.TransformBlock(inBlock, 0, blockSize, outBlock, 0);
                    decrypted.Write(outBlock, 0, written);
                    position += blockSize;
                }

                int rest = (int)(input.Length - position);
                input.Read(inBlock, 0, rest);
                byte[] finalBlock = decryptor.TransformFinalBlock(inBlock, 0, rest);
                decrypted.Write(finalBlock, 0, finalBlock.Length);

                source = decrypted;
                source.Position = 0L;
                result = decrypted;
            }

            if ((flags & 8) != 0)
            {
                inflated.Position = 0L;
                // Reads from the decrypted buffer when flag 2 was set, otherwise straight from the
                // input after the header.
                DeflateStream deflate = new DeflateStream(source, CompressionMode.Decompress);
                int bufferSize = 1000;
                byte[] buffer = new byte[bufferSize];
                int read;
                do
                {
                    read = deflate.Read(buffer, 0, bufferSize);
                    if (read > 0)
                        inflated.Write(buffer, 0, read);
                }
                while (read >= bufferSize);
                result = inflated;
            }

            if (result != null)
                return result.ToArray();

            // With neither flag set, the bytes after the header are returned unchanged.
            byte[] raw = new byte[input.Length - input.Position];
            input.Read(raw, 0, raw.Length);
            return raw;
        }
    }
}
