/*
 * Reads one named manifest resource from the executing assembly, runs it through ResourceDecoder
 * once in ResourceStrings' static constructor, and then serves length-prefixed UTF-16 strings from
 * the decoded bytes by byte offset. ResourceDecoder skips a header and reads a flags byte whose
 * inverted bits select DES decryption, Deflate decompression, both or neither. Each stage writes
 * into its own static MemoryStream that is reused across calls, and the final bytes come back as a
 * fresh array. Decode(Stream) serializes use of those buffers with a lock; after a
 * HostProtectionException, DecodeCore is called without it.
 */
#pragma warning disable 1591

namespace Brivelin.DalraVel.Internal
{
    using System;
    using System.IO;
    using System.IO.Compression;
    using System.Text;
    using System.Diagnostics.CodeAnalysis;
    using System.Reflection;
    using System.Resources;

	using Brivelin.DalraVel;
	using Brivelin.DalraVel.Resources;

    using System.Globalization;

    using System.Security;
    using System.Security.Cryptography;
    using System.Runtime.CompilerServices;

    using System.Windows.Forms;

    using System.Security.Permissions;
    


    internal class ResourceStrings
    {
        /// <summary>
        /// Runs once, before the first GetString call: the Base64 text becomes the resource name
        /// through UTF-8, and that resource's stream is decoded into data.
        /// </summary>
        static ResourceStrings()
        {
            if (data == null)
            {
                String s = "Q3lQbHVnSW4k";
                byte[] b = Convert.FromBase64String(s);
                s = Encoding.UTF8.GetString(b, 0, b.Length);

                Stream s1 = Assembly.GetExecutingAssembly().GetManifestResourceStream(s);
                data = ResourceDecoder.Decode(97L, s1);
            }
        }

        
        internal static readonly byte[] data;

        /// <summary>
        /// n is a byte offset to a length prefix, not a string index; the prefix is followed by
        /// that many bytes of UTF-16 text.
        /// </summary>
        internal static String GetString(int n)  // string
        {
            int s;
            byte[] buffer = ResourceStrings.data;
            // Top bit clear: a one-byte length of 0–127.
            if ((buffer[n] & 0x80) == 0)
            {
                s = buffer[n];
                n++;
            }
            else if ((buffer[n] & 0x40) == 0)
            {
                s = (buffer[n] & 0x7F) << 8;
                s |= buffer[n + 1];		   
                n += 2;
            }
            else
            {
                s = (buffer[n] & 0x3F) << 24;
                s |= buffer[n + 1] << 16;
                s |= buffer[n + 2] << 8;
                s |= buffer[n + 3];
                n += 4;
            }

            // A zero length returns String.Empty without reading any text bytes.
            if (s < 1)
                return String.Empty;

            String s1 = Encoding.Unicode.GetString(buffer, n, s);
            // Interning makes repeated lookups of the same text return one shared instance.
            return String.Intern(s1);
        }

    }

    internal class ResourceDecoder
    {
        static ResourceDecoder()
        {
            mShared =  null;
            fdShared = null;

            iMaxMemorySize = Int32.MaxValue; // unlimited
            intMaxDecompressionSize = Int32.MinValue; 

            mShared = new MemoryStream(0);                        
            fdShared = new MemoryStream(0);

            lockObject = new Object();
        }

		/// <summary>
		/// Returns the 16 hex digits after "PublicKeyToken=" (15 characters skipped) as eight
		/// bytes; after GetBytes and Reverse, on a little-endian platform they are in the same
		/// order as the text. Returns null when there is no token, when it reads "null", or when
		/// parsing throws.
		/// </summary>
		private static byte[] GetPublicKeyToken(Assembly assembly)
		{
			byte[] data = null;
			try
			{
				string name = assembly.FullName;
				int i = name.IndexOf("PublicKeyToken=");
				if (i < 0)
					i = name.IndexOf("publickeytoken=");
				if (i < 0)
					return null;
				i += 15;
				if (name[i] == 'n' || name[i] == 'N')// null
					return null;
				string t = name.Substring(i, 16);
				long l = long.Parse(t, NumberStyles.HexNumber);
				data = BitConverter.GetBytes(l);
				Array.Reverse(data);
			}
			catch { }
			return data;
		}

		private static readonly Object lockObject;

		/// <summary>
		/// Always passes 97L, and the lock keeps concurrent callers from writing into the shared
		/// buffers at the same time.
		/// </summary>
		internal static byte[] Decode(Stream s)
        {
            byte[] a;
			lock(lockObject)
				a = DecodeCore(97L, s);
            return a;
        }

		/// <summary>
		/// l reaches DecodeCore only on the fallback path, which runs without the lock.
		/// </summary>
		internal static byte[] Decode(long l, Stream s)
		{
			try
			{
				return Decode(s);
			}
			catch(HostProtectionException)
			{
				return DecodeCore(l, s);
			}
		}

	    internal static byte[] DecodeCore(long ul, Stream s)
        {

            int i;
            Stream s1 = s;
			MemoryStream ms = null;

            // i runs from 1 to 3, so three header bytes are skipped.
            for (i = 1; i < 4; i++)
                s.ReadByte();  // skip header

            UInt16 flags = (UInt16) s.ReadByte();
            // The stored flags byte is inverted before testing: a stored 0xF5 becomes 0xFF0A,
            // which has both bit 2 and bit 8 set. At end of stream, ReadByte's -1 inverts to 0, so
            // no stage runs.
            flags = (UInt16) (~flags);

            if ((flags & MASK_SE_VS_ENCRYPTED) != 0)
            {
                SymmetricAlgorithm sa = new DESCryptoServiceProvider();
                
                // The layout after the flags is an 8-byte IV and then an 8-byte key.
                byte[] iv = new byte[8];
                s.Read(iv, 0, 8);
                sa.IV = iv;

                byte[] key = new byte[8];
                s.Read(key, 0, 8);
                bool zero = true;
                foreach(byte b in key)
                    if (b != 0)
                    {
                        zero = false; 
                        break;
                    }

                // When all eight key bytes read are zero, the key comes from the executing
                // assembly's public key token.
                if (zero)                    
                    key = GetPublicKeyToken(Assembly.GetExecutingAssembly());

                sa.Key = key;
             

                if (mShared == null)
                {
					if (iMaxMemorySize == Int32.MaxValue)
                        mShared.Capacity = (int) s.Length;
                    else
                        mShared.Capacity = iMaxMemorySize;
                }

                mShared.Position = 0;

                ICryptoTransform ct = sa.CreateDecryptor();
                int inBS = ct.InputBlockSize;
                int outBS = ct.OutputBlockSize; 
                byte[] outbuf = new byte[ct.OutputBlockSize];
                byte[] inbuf = new byte[ct.InputBlockSize];

                
                // decrypt block by block

                int l = (int) s.Position;

                // Whole blocks are decrypted while more than one block remains, which leaves the
                // last block for TransformFinalBlock to strip padding. For example, with position
                // 20 and length 44, the loop reads blocks at 20 and 28, and the bytes from 36 to
                // 44 go to the final call.
                while (l + inBS < s.Length) 
                {
                    s.Read(inbuf, 0, inBS);
                    int q = ct.TransformBlock(inbuf, 0, inBS, outbuf, 0);
                    mShared.Write(outbuf, 0, q);
                    l += inBS;
                }

                // decrypt final block
                int lastInBS = s.Read(inbuf, 0, (int) (s.Length - l));                
                byte[] lastOutBS = ct.TransformFinalBlock(inbuf, 0, (int) (s.Length - l));
                mShared.Write(lastOutBS, 0, lastOutBS.Length);
                ms = mShared;

                // Rewound so the decompression stage reads the decrypted bytes from their start.
                ms.Position = 0;
             
                s1 = ms;
            }

            // s1 is either the decrypted buffer or the original stream at its current position.
            if ((flags & MASK_SE_VS_COMPRESSED) != 0)
            {
                if (fdShared == null)
                {
					if (intMaxDecompressionSize == Int32.MinValue)
                        fdShared.Capacity = (int) s1.Length * 2;
                    else 
                        fdShared.Capacity = intMaxDecompressionSize;
                }

                fdShared.Position = 0;

                DeflateStream ds = new DeflateStream(s1, CompressionMode.Decompress);
                int l1;
                int blockSize = 1000;
                byte[] bl = new byte[blockSize];

                // block by block
                do
                {
                    // Reading stops at the first read that returns fewer than 1000 bytes.
                    l1 = ds.Read(bl, 0, blockSize);
                    if (l1 > 0)
                        fdShared.Write(bl, 0, l1);
                } while (l1 >= blockSize);                                                                

                ms = fdShared;
            }

			// With neither flag set, the rest of the original stream after the flags byte is
			// returned.
			if (ms != null)
				return ms.ToArray(); 
			else
			{
				byte[] r = new byte[s.Length - s.Position];
				int l2 = s.Read(r, 0, r.Length);
				return r;
			}

        }

		private static readonly int iMaxMemorySize;
		private static readonly int intMaxDecompressionSize;

		/// <summary>
		/// Bit masks tested against the inverted flags byte.
		/// </summary>
		private const byte MASK_SE_VS_ENCRYPTED = 2;
		private const byte MASK_SE_VS_COMPRESSED = 8;

		/// <summary>
		/// These buffers are reused by every call and returned through ToArray, so their content is
		/// copied out.
		/// </summary>
		private static readonly MemoryStream mShared;
		private static readonly MemoryStream fdShared;

    } 
}

#pragma warning restore 1591
