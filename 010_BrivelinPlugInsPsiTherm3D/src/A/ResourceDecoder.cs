/*
 * Turns a resource stream into bytes by reading a short header, then optionally DES-decrypting and
 * deflate-decompressing the payload. Decode serializes callers with a lock because both stages
 * reuse the static decryptBuffer and inflateBuffer. DecodeCore returns copies via ToArray, so
 * callers never hold those buffers. When the header marks neither stage, the remaining input bytes
 * are returned unchanged.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Globalization;
using System.Security;
using System.Security.Cryptography;
using System.Reflection;

namespace A
{
  class ResourceDecoder
  {
    private const long DecodeMode = 97L;
    private const ushort EncryptedFlag = 2;
    private const ushort CompressedFlag = 8;

    static readonly MemoryStream decryptBuffer = new MemoryStream(0);
    static readonly MemoryStream inflateBuffer = new MemoryStream(0);

    static readonly object syncRoot;

    static ResourceDecoder()
    {
      syncRoot = new object();
    }

    public ResourceDecoder()
    {
    }

    /// <summary>
    /// Reads the 16 hex digits after PublicKeyToken= in the assembly's full name and returns them
    /// as 8 bytes; a null token or any parse failure gives null.
    /// </summary>
    static byte[] GetPublicKeyToken(Assembly assembly)
    {
      try
      {
        String fullName = assembly.FullName;
        int ix = fullName.IndexOf("PublicKeyToken=");
        if (ix < 0)
        {
          ix = fullName.IndexOf("publickeytoken=");
        }
        if (ix < 0)
        {
          return null;
        }
        // Skips the 15 characters of the PublicKeyToken= prefix.
        ix += 15;
        if (fullName[ix] == 'n' || fullName[ix] == 'N')
        {
          return null;
        }
        String tokenText = fullName.Substring(ix, 16);

        Int64 tokenValue = Int64.Parse(tokenText, NumberStyles.HexNumber);
        byte[] token = BitConverter.GetBytes(tokenValue);
        // BitConverter yields the low byte first on little-endian hosts, so reversing restores the
        // order of the hex text.
        Array.Reverse(token);
        return token;
      }
      catch
      {
      }
      return null;
    }

    internal static byte[] Decode(Stream stream)
    {
      byte[] ret;
      lock (syncRoot)
      {
        ret = DecodeCore(DecodeMode, stream);
      }
      return ret;
    }

    /// <summary>
    /// When the locked call throws HostProtectionException, DecodeCore runs again without taking
    /// the lock.
    /// </summary>
    internal static byte[] Decode(long mode, Stream stream)
    {
      try
      {
        return Decode(stream);
      }
      catch (HostProtectionException)
      {
        return DecodeCore(DecodeMode, stream);
      }
    }

    internal static byte[] DecodeCore(long mode, Stream input)
    {
      Stream source = input;
      MemoryStream result = null;

      // Skips the first three header bytes; the fourth, stored inverted, holds the flags.
      for (int i = 1; i < sizeof(int); i++)
      {
        input.ReadByte();
      }

      ushort flags = (ushort)input.ReadByte();
      flags = (ushort)~flags;

      // Encrypted layout after the flags: an 8-byte IV, an 8-byte key, then ciphertext up to the
      // end of the stream.
      if ((flags & EncryptedFlag) != 0)
      {
        DESCryptoServiceProvider des = new DESCryptoServiceProvider();

        byte[] iv = new byte[8];
        input.Read(iv, 0, 8);
        des.IV = iv;

        byte[] key = new byte[8];
        input.Read(key, 0, 8);
        Boolean keyIsEmpty = true;
        foreach (byte keyByte in key)
        {
          if (keyByte != 0)
          {
            keyIsEmpty = false;
            break;
          }
        }
        if (keyIsEmpty)
        {
          key = GetPublicKeyToken(Assembly.GetExecutingAssembly());
        }
        des.Key = key;

        decryptBuffer.SetLength(0);
        decryptBuffer.Position = 0;

        ICryptoTransform decryptor = des.CreateDecryptor();
        int blockSize = decryptor.InputBlockSize;
        byte[] outputBlock = new byte[decryptor.OutputBlockSize];
        byte[] inputBlock = new byte[decryptor.InputBlockSize];
        int position = (int)input.Position;
        int written;
        // Full blocks are transformed while more than one block remains, so the last one goes to
        // TransformFinalBlock, which strips the padding. For example, with blockSize 8, position
        // 20 and length 44, the loop handles blocks at 20 and 28, and the block at 36 is final.
        while (position + blockSize < input.Length)
        {
          input.Read(inputBlock, 0, blockSize);
          written = decryptor.TransformBlock(inputBlock, 0, blockSize, outputBlock, 0);
          decryptBuffer.Write(outputBlock, 0, written);
          position += blockSize;
        }
        input.Read(inputBlock, 0, (int)(input.Length - position));
        byte[] finalBlock = decryptor.TransformFinalBlock(inputBlock, 0, (int)(input.Length - position));
        decryptBuffer.Write(finalBlock, 0, finalBlock.Length);

        source = decryptBuffer;
        source.Position = 0;
        result = decryptBuffer;
      }

      // Inflates from the decrypted buffer when the payload was encrypted, otherwise straight from
      // the input.
      if ((flags & CompressedFlag) != 0)
      {
        inflateBuffer.SetLength(0);
        inflateBuffer.Position = 0;

        DeflateStream inflater = new DeflateStream(source, CompressionMode.Decompress);
        int len = 1000;
        byte[] chunk = new byte[len];
        int read;
        // Reads 1000-byte chunks and stops at the first read that returns fewer bytes.
        do
        {
          read = inflater.Read(chunk, 0, len);
          if (read > 0)
          {
            inflateBuffer.Write(chunk, 0, read);
          }
        }
        while (read >= len);

        result = inflateBuffer;
      }
      if (result != null)
      {
        return result.ToArray();
      }
      byte[] rest = new byte[input.Length - input.Position];
      input.Read(rest, 0, rest.Length);

      return rest;
    }
  }
}
