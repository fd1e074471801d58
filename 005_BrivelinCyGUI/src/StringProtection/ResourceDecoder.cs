/*
 * Turns an embedded byte stream into a plain byte array. It skips a short header and reads a flag
 * byte, then may DES-decrypt and deflate-decompress the rest. The flag byte is stored
 * complemented: the value 2 asks for decryption and 8 for decompression. With neither flag set,
 * the remaining bytes come back as read. Both stages write into shared static MemoryStreams, which
 * is why DecodeLocked serializes calls through syncRoot.
 */
using System;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Security.Cryptography;
using System.Reflection;

namespace StringProtection {
	internal class ResourceDecoder {
		private static readonly Object syncRoot;
		private static readonly int decryptCapacity;
		private static readonly int inflateCapacity;
		private static readonly MemoryStream decryptBuffer;
		private static readonly MemoryStream inflateBuffer;
		private static readonly byte reserved;
		static ResourceDecoder () {
			decryptBuffer = null;
			inflateBuffer = null;
			decryptCapacity = Int32.MaxValue;
			inflateCapacity = Int32.MinValue;
			decryptBuffer = new MemoryStream (0);
			inflateBuffer = new MemoryStream (0);
			syncRoot = new Object ();
		}
		/// <summary>
		/// Keeps only the simple name before the first comma of FullName, or the whole string if
		/// there is no comma.
		/// </summary>
		private static String GetAssemblyName (Assembly assembly) {
			String name = assembly.FullName;
			int comma = name.IndexOf (',');
			if (comma >= 0) {
				name = name.Substring (0, comma);
			}
			return name;
		}
		/// <summary>
		/// Reads the 16 hex digits after the token label in FullName and returns them as 8 bytes in
		/// the order written. A null token, no label or any parse failure gives null.
		/// </summary>
		private static byte[] GetPublicKeyToken (Assembly assembly) {
			try {
				String name = assembly.FullName;
				int index = name.IndexOf (("PublicKeyToken="));
				if (index < 0) {
					index = name.IndexOf (("publickeytoken="));
				}
				if (index < 0) {
					return null;
				}
				// 15 is the length of the label text, so index now points at the first token
				// character. An 'n' there means the token reads null.
				index += 15;
				if ((name[index] == 'n') || (name[index] == 'N')) {
					return null;
				}
				String tokenText = name.Substring (index, 16);
				long token = Int64.Parse (tokenText, NumberStyles.HexNumber);
				// On little-endian platforms, BitConverter yields the low byte first, and the
				// reverse restores text order. Token 0123456789abcdef becomes 01 23 45 67 89 AB CD
				// EF.
				byte[] tokenBytes = BitConverter.GetBytes (token);
				Array.Reverse (tokenBytes);
				return tokenBytes;
			} catch {}
			return null;
		}
		internal static byte[] DecodeLocked (Stream stream) {
			byte[] result;
			lock (syncRoot) {
				result = DecodeCore (97L, stream);
			}
			return result;
		}
		/// <summary>
		/// Falls back to the unlocked decoder when DecodeLocked throws HostProtectionException.
		/// </summary>
		internal static byte[] Decode (long seed, Stream stream) {
			try {
				return DecodeLocked (stream);
			} catch (System.Security.HostProtectionException) {
				return DecodeCore (97L, stream);
			}
		}
		internal static byte[] DecodeCore (long seed, Stream stream) {
			Stream source = stream;
			MemoryStream output = null;
			int headerIndex;
			// Skips three header bytes. The fourth byte, complemented, holds the flags.
			for (headerIndex = 1; headerIndex < 4; headerIndex++) {
				stream.ReadByte ();
			}
			ushort flags = (ushort)stream.ReadByte ();
			flags = (ushort)~flags;
			if ((flags & 2) != 0) {
				// The 8 bytes after the flags are the IV and the next 8 are the key.
				DESCryptoServiceProvider des = new DESCryptoServiceProvider ();
				byte[] iv = new byte[8];
				int ivRead = stream.Read (iv, 0, 8);
				des.IV = iv;
				byte[] key = new byte[8];
				int keyRead = stream.Read (key, 0, 8);
				bool keyEmpty = true;
				foreach (byte keyByte in key) {
					if (keyByte != 0) {
						keyEmpty = false;
						break;
					}
				}
				// A key made only of zero bytes is replaced by this assembly's public key token.
				if (keyEmpty) {
					key = GetPublicKeyToken (Assembly.GetExecutingAssembly ());
				}
				des.Key = key;
				if (decryptBuffer == null) {
					if (decryptCapacity == Int32.MaxValue) {
						decryptBuffer.Capacity = (int)stream.Length;
					}
					else {
						decryptBuffer.Capacity = decryptCapacity;
					}
				}
				decryptBuffer.Position = 0L;
				int outputBlockSize;
				{
					ICryptoTransform decryptor = des.CreateDecryptor ();
					int inputBlockSize = decryptor.InputBlockSize;
					outputBlockSize = decryptor.OutputBlockSize;
					byte[] outputBlock = new byte[decryptor.OutputBlockSize];
					byte[] inputBlock = new byte[decryptor.InputBlockSize];
					int position = (int)stream.Position;
					int written;
					// Full blocks go through TransformBlock while more than one block remains, and
					// the rest goes to TransformFinalBlock. With 8-byte blocks and 24 bytes after
					// the key, two blocks are handled in the loop and the last 8 bytes in the
					// final call.
					while (position + inputBlockSize < stream.Length) {
						stream.Read (inputBlock, 0, inputBlockSize);
						written = decryptor.TransformBlock (inputBlock, 0, inputBlockSize, outputBlock, 0);
						decryptBuffer.Write (outputBlock, 0, written);
						position += inputBlockSize;
					}
					stream.Read (inputBlock, 0, (int)(stream.Length - position));
					byte[] finalBlock = decryptor.TransformFinalBlock (inputBlock, 0, (int)(stream.Length - position));
					decryptBuffer.Write (finalBlock, 0, finalBlock.Length);
					// If decompression is also asked for, it reads the decrypted bytes from their
					// start.
					source = decryptBuffer;
					source.Position = 0L;
					output = decryptBuffer;
				}
			}
			if ((flags & 8) != 0) {
				if (inflateBuffer == null) {
					if (inflateCapacity == Int32.MinValue) {
						inflateBuffer.Capacity = (int)source.Length * 2;
					}
					else {
						inflateBuffer.Capacity = inflateCapacity;
					}
				}
				inflateBuffer.Position = 0L;
				// Reads in 1000-byte chunks and stops after the first read that returns fewer than
				// 1000 bytes.
				DeflateStream inflater = new DeflateStream (source, CompressionMode.Decompress);
				int chunkSize = 1000;
				byte[] chunk = new byte[chunkSize];
				int read;
				do {
					read = inflater.Read (chunk, 0, chunkSize);
					if (read > 0) {
						inflateBuffer.Write (chunk, 0, read);
					}
				} while (read >= chunkSize);
				output = inflateBuffer;
			}
			// With only decryption, output is the decrypt buffer. Without either flag, the bytes
			// after the header are returned unchanged.
			if (output != null) {
				return output.ToArray ();
			}
			byte[] rest = new byte[stream.Length - stream.Position];
			stream.Read (rest, 0, rest.Length);
			return rest;
		}
	}
}
