/*
 * Turns a packed byte stream into plain bytes. It skips a three-byte header and reads one flag
 * byte, whose bitwise complement selects DES decryption (bit value 2), Deflate decompression (bit
 * value 8), both in that order, or neither. Decode serialises callers on one lock because both
 * stages write into two shared static MemoryStreams, which are reset rather than reallocated on
 * each call. When a stage ran, the last buffer written is copied out with ToArray; otherwise the
 * rest of the input is returned as read.
 */
using System;
using System.Text;
using System.Runtime;
using System.Resources;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using System.Globalization;
using System.Security;
using System.Security.AccessControl;
using System.Security.Cryptography;
using System.Security.Policy;
using System.Security.Principal;
using System.Threading;

namespace Brivelin.AECPlus.Tools.Protection
{
	internal class ResourceDecoder
	{		
		/// <summary>
		/// The lock and both buffers are created once and shared by every call, and DecodeCore
		/// empties a buffer with SetLength(0) before refilling it.
		/// </summary>
		static ResourceDecoder()
		{
			DecryptBuffer = new System.IO.MemoryStream(0);
			InflateBuffer = new System.IO.MemoryStream(0);
			SyncRoot = new Object();
		}

		public ResourceDecoder()
		{
		}


		/// <summary>
		/// Returns the public key token from the assembly's display name as eight bytes in the
		/// order the hex digits appear. For example, the text 0123456789abcdef parses to a long,
		/// GetBytes gives little-endian bytes, and the reverse yields 01 23 45 67 89 AB CD EF.
		/// Returns null when there is no token, when it starts with n or N, or when any step
		/// throws.
		/// </summary>
		private static byte[] GetPublicKeyToken(Assembly assembly)
		{
			byte[] result;
			try {
				string fullName = assembly.FullName;
				int num = fullName.IndexOf("PublicKeyToken=");
				if (num < 0) 
				{
					num = fullName.IndexOf("publickeytoken=");
				}
				
				if (num < 0) 
				{
					result = null;
				}
				else
				{
					// 15 is the length of the matched key text, so num now points at the first hex
					// digit.
					num += 15;
					if (fullName[num] == 'n' || fullName[num] == 'N') 
					{
						result = null;
					}
					else 
					{
						string value = fullName.Substring(num, 16);
						long num2 = long.Parse(value, NumberStyles.HexNumber);
						byte[] bytes = BitConverter.GetBytes(num2);
						Array.Reverse(bytes);
						result = bytes;
					}
				}
			} catch {
				result = null;
			}
			return result;
		}
		

		internal static byte[] Decode(Stream stream)
		{
			object obj;
			// SyncRoot is held for the whole decode, so two threads never interleave writes into
			// the shared buffers.
			Monitor.Enter(obj = SyncRoot);
			byte[] result;
			try {
				result = DecodeCore(97L, stream);
			} finally {
				Monitor.Exit(obj);
			}
			return result;
		}


		internal static byte[] DecodeWithFallback(long mode, Stream stream)
		{
			byte[] result;
			try {
				// If the host raises HostProtectionException, decoding is retried through
				// DecodeCore without taking the lock.
				result = Decode(stream);
			}  
			catch (HostProtectionException) {
				result = DecodeCore(97L, stream);
			}
			return result;
		}


		/// <summary>
		/// The stream must support Length and Position, because the decrypt loop and the plain-copy
		/// branch measure what remains from them.
		/// </summary>
		internal static byte[] DecodeCore(long mode, Stream stream)
		{
			byte[] result;
			Stream inStream = stream;
			MemoryStream memoryStream = null;
			// The three header bytes are read and discarded; their values are not used.
			for (int i = 1; i < 4; i++) 
			{
				int ri = stream.ReadByte();
			}
			
			ushort num = (ushort)stream.ReadByte();
			// The flag is stored complemented. A stored 0xF5 becomes 0xFF0A after ~ and the ushort
			// cast, which sets bits 2 and 8, so the stream is decrypted and then inflated. At end
			// of stream, ReadByte's -1 turns into 0, so neither stage runs.
			num = (ushort)~(int)num;
			if ((num & 2) != 0) 
			{
				DESCryptoServiceProvider dESCryptoServiceProvider = new DESCryptoServiceProvider();
				// The eight bytes after the flag are the IV and the next eight are the key.
				byte[] array = new byte[8];
				int ci = stream.Read(array, 0, 8);
				dESCryptoServiceProvider.IV = array;
				byte[] array2 = new byte[8];
				int ei = stream.Read(array2, 0, 8);
				bool flag = true;
				byte[] array3 = array2;
				for (int j = 0; j < array3.Length; j++) 
				{
					byte b = array3[j];
					if (b != 0) 
					{
						flag = false;
						break;
					}
				}
				// An all-zero key field means the key comes from the executing assembly's public
				// key token instead.
				if (flag) 
				{
					array2 = GetPublicKeyToken(Assembly.GetExecutingAssembly());
				}
				dESCryptoServiceProvider.Key = array2;
				DecryptBuffer.SetLength(0L);
				ICryptoTransform cryptoTransform = dESCryptoServiceProvider.CreateDecryptor();
				int inputBlockSize = cryptoTransform.InputBlockSize;
				int outputBlockSize = cryptoTransform.OutputBlockSize;
				byte[] array4 = new byte[cryptoTransform.OutputBlockSize];
				byte[] array5 = new byte[cryptoTransform.InputBlockSize];
				int num2 = (int)stream.Position;
				// Whole blocks go through TransformBlock while more than one block remains, and
				// the remainder goes to TransformFinalBlock. With 16 bytes left and 8-byte blocks,
				// the loop runs once and the final call gets the last 8 bytes.
				while (num2 + inputBlockSize < stream.Length)
				{
					stream.Read(array5, 0, inputBlockSize);
					int count = cryptoTransform.TransformBlock(array5, 0, inputBlockSize, array4, 0);
					DecryptBuffer.Write(array4, 0, count);
					num2 += inputBlockSize;
				}
				int num3 = stream.Read(array5, 0, (int)(stream.Length - num2));
				byte[] array6 = cryptoTransform.TransformFinalBlock(array5, 0, (int)(stream.Length - num2));
				DecryptBuffer.Write(array6, 0, array6.Length);
				// The decrypted bytes become the input for inflation and, if inflation is off, the
				// result.
				inStream = DecryptBuffer;
				inStream.Position = 0L;
				memoryStream = DecryptBuffer;
			}
			if ((num & 8) != 0) 
			{
				InflateBuffer.SetLength(0L);
				DeflateStream deflateStream = new DeflateStream(inStream, CompressionMode.Decompress);
				int num4 = 1000;
				byte[] array7 = new byte[num4];
				int num5;
				do 
				{
					num5 = deflateStream.Read(array7, 0, num4);
					if (num5 > 0) 
					{
						InflateBuffer.Write(array7, 0, num5);
					}
				} while (num5 >= num4);
				memoryStream = InflateBuffer;
			}
			if (memoryStream != null) 
			{
				result = memoryStream.ToArray();
			}
			else 
			{
				// Neither stage ran, so the bytes that follow the flag are copied unchanged.
				byte[] array8 = new byte[stream.Length - stream.Position];
				int num6 = stream.Read(array8, 0, array8.Length);
				result = array8;
			}
			return result;
		}
		

		private static readonly object SyncRoot;
		private static readonly MemoryStream DecryptBuffer;
		private static readonly MemoryStream InflateBuffer;
	}
}
