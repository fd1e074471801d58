/*
 * Starts a desktop editor. Main sets the thread culture from a stored setting, brings up the
 * program's subsystems in a fixed order and then runs a dialog. The setting's name comes from
 * StringTable, which loads an embedded resource through ResourceReader and reads length-prefixed
 * UTF-16 strings from the bytes it returns. ResourceReader skips a short header and reads a flag
 * byte. The flags choose DES decryption, deflate decompression, both, or a plain copy of the rest
 * of the stream.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using System.Windows.Forms;
using System.Diagnostics; //Debug.Assert (...)
using System.Globalization;
using System.Reflection;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

using Brivelin.MeltaBex.Public;

using Brivelin.CyCore;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Materials;

namespace Startup {
  static class Launcher {
    internal const string LanguageSettingKey = "Language";
    internal const string DefaultCultureName = "de-DE";
    internal const string ChooseLanguageFlag = "ChooseLanguageAlready";

    [STAThread]
    static void Main() {
      GlobalConfig.PreReadExeConfigFile ();
      string cultureName = System.Threading.Thread.CurrentThread.CurrentUICulture.Name;
      // Looks up a stored culture name, using the current UI culture name as the default; with no
      // resource data the key passed is "#1".
      cultureName = Brivelin.PrilaZo.Win32.RegistryAccess.GetStringRegistryValue (StringTable.GetString (1) , cultureName);
      // An empty result leaves the thread's cultures unchanged. Both are set before any form is
      // built, so the dialog starts with the chosen culture.
      if (!string.IsNullOrEmpty (cultureName)) {
       System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo (cultureName);
       System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo (cultureName);
      }
      // These steps stay in this order, with the full config read after IOManager starts and file
      // types updated after AECManager has initialized.
      IOManager.Initialize ();
      GlobalConfig.ReadExeConfigFile ();
      Brivelin.CyCore.Application.Initialize ();
      SceneManager.StartupInitialize ();
      AECManager.Initialize ();
      IOManager.UpdateSupportedFileTypes ();
      System.Windows.Forms.Application.Run(new EditMaterialDatabaseDialog());
    }
  }

 internal class AssemblyInfoAttribute : Attribute {
  public AssemblyInfoAttribute(string str) {
  }
 }

static class StringTable {
 internal static readonly byte[] StringData;

 static StringTable() {
  if (StringData == null) {
   string resourceName = "QWVjTWF0RWRpdCQ=";
   byte[] nameBytes = System.Convert.FromBase64String (resourceName);
   resourceName = System.Text.Encoding.UTF8.GetString (nameBytes, 0, nameBytes.Length);
   Stream resourceStream = Assembly.GetExecutingAssembly ().GetManifestResourceStream (resourceName);
   // The blob is not in the sources: with no stream there is nothing to decode.
   if (resourceStream != null) StringData = ResourceReader.ReadResourceStream (97, resourceStream);
  }
 }
 /// <summary>
 /// The first byte at offset holds the string's byte length. With the top bit clear it is one byte.
 /// With bits 10 it is two bytes, so 0x81 0x02 gives 258 bytes, or 129 UTF-16 chars. With bits 11
 /// the low six bits and three more bytes give the length.
 /// </summary>
 internal static string GetString(int offset) {
  // With no data each call returns a placeholder, so GetString(1) gives "#1".
  if (StringData == null) return "#" + offset;
  int length = 0;
  if ((StringData [offset] & 0x80) == 0) {
   length = StringData [offset];
   offset += 1;
  } else if ((StringData [offset] & 0x40) == 0) {
   length = (StringData [offset] & ~0x80) << 8;
   length |= StringData [offset + 1];
   offset += 2;
  } else {
   length = (StringData [offset] & ~0xc0) << 24;
   length |= StringData [offset + 1] << 16;
   length |= StringData [offset + 2] << 8;
   length |= StringData [offset + 3];
   offset += 4;
  }
  if (length < 1)
   return string.Empty;
  string text = System.Text.Encoding.Unicode.GetString (StringData, offset, length);
  // Interning makes repeated reads of one offset return the same string instance.
  return string.Intern (text);
 }
}
static class ResourceReader {

  static readonly object syncRoot;
  static readonly int decryptCapacity;
  static readonly int inflateCapacity;
  static readonly MemoryStream decryptBuffer = null;
  static readonly MemoryStream inflateBuffer = null;

  static ResourceReader() {
    decryptCapacity = int.MaxValue;
    inflateCapacity = int.MinValue;
    decryptBuffer = new MemoryStream (0);
    inflateBuffer = new MemoryStream (0);
    syncRoot = new object ();
  }
  /// <summary>
  /// Reads the 16 hex digits after the 15-character "PublicKeyToken=" marker. It returns null for a
  /// "null" token or any parse failure. On a little-endian machine the reverse puts the bytes in
  /// text order, so "0123456789abcdef" gives 01 23 45 67 89 AB CD EF.
  /// </summary>
  private static byte[] GetPublicKeyToken(Assembly assembly) {
    try {
      string fullName = assembly.FullName;
      int index = fullName.IndexOf ("PublicKeyToken=");
      if (index < 0) {
       index = fullName.IndexOf ("publickeytoken=");
      }
      if (index < 0)
        return null;
      index += 15;
      if (fullName [index] == 'n' || fullName [index] == 'N')
        return null;
      string tokenText = fullName.Substring (index, 16);
      long tokenValue = long.Parse (tokenText, System.Globalization.NumberStyles.HexNumber);
      byte[] token = System.BitConverter.GetBytes (tokenValue);
      System.Array.Reverse (token);
      return token;
    }
    catch {}
    return null;
  }
  /// <summary>
  /// The lock makes callers take turns, because both decode buffers are static and shared.
  /// </summary>
  internal static byte[] ReadSecureStream(Stream stream) {
    byte[] data;
    lock (syncRoot) {
      data = DecodeResource (97, stream);
    }
    return data;
  }
  internal static byte[] ReadResourceStream(long seed, Stream stream) {
    try {
      return ResourceReader.ReadSecureStream (stream);
    } catch (System.Security.HostProtectionException) {
      return DecodeResource (97, stream);
    }
  }
  internal static byte[] DecodeResource(long seed, Stream stream) {
   Stream source = stream;
   MemoryStream result = null;
   int index;
   // Skips three header bytes and inverts the fourth into flags. A stored 0xF5 becomes 0xFF0A,
   // which sets bit 2 (decrypt) and bit 8 (inflate).
   for (index = 1; index < 4; index++) { stream.ReadByte (); }
   ushort flags = (ushort)stream.ReadByte ();
   flags = (ushort)~flags;
   if ((flags & 2) != 0) {
   System.Security.Cryptography.DESCryptoServiceProvider des;
    des = new System.Security.Cryptography.DESCryptoServiceProvider ();
    byte[] iv = new byte[8];
    // An 8-byte IV and then an 8-byte key follow the header. If every key byte is zero, the
    // executing assembly's public-key token is used as the key instead.
    stream.Read (iv, 0, 8);
    des.IV = iv;
    byte[] key = new byte[8];
    stream.Read (key, 0, 8);
    bool keyIsEmpty = true;
    foreach (byte keyByte in key) {
     if (keyByte != 0x00) {
      keyIsEmpty = false;
      break;
     }
    }
    if (keyIsEmpty)
     key = GetPublicKeyToken (Assembly.GetExecutingAssembly ());
    des.Key = key;
    if (decryptBuffer == null) {
     if (decryptCapacity == int.MaxValue)
      decryptBuffer.Capacity = (int)stream.Length;
     else decryptBuffer.Capacity = (int)decryptCapacity;
    }
    decryptBuffer.Position = 0;
    System.Security.Cryptography.ICryptoTransform decryptor;
    decryptor = des.CreateDecryptor ();
    int inputBlockSize = decryptor.InputBlockSize;
    byte[] outputBlock = new byte[decryptor.OutputBlockSize];
    byte[] inputBlock = new byte[decryptor.InputBlockSize];
    int position = (int)stream.Position;
    int written;
    // Feeds whole blocks while more than one block remains. For a 100-byte stream with 20 bytes of
    // header, blocks start at 20 through 84 (nine blocks), and the last 8 bytes go to
    // TransformFinalBlock. Output is written by its returned count, which can be smaller than a
    // block.
    while (position + inputBlockSize < stream.Length) {
     stream.Read (inputBlock, 0, inputBlockSize);
     written = decryptor.TransformBlock (inputBlock, 0, inputBlockSize, outputBlock, 0);
     decryptBuffer.Write (outputBlock, 0, written);
     position += inputBlockSize;
    }
    stream.Read (inputBlock, 0, (int)(stream.Length - position));
    byte[] finalBlock = decryptor.TransformFinalBlock (inputBlock, 0, (int)(stream.Length - position));
    decryptBuffer.Write (finalBlock, 0, finalBlock.Length);
    // The decrypted bytes become the input for the inflate step.
    source = decryptBuffer;
    source.Position = 0;
    result = decryptBuffer;
   }
    System.IO.Compression.DeflateStream inflater;
   int chunkSize, bytesRead;
   byte[] chunk;
   // Inflates either the decrypted buffer or the raw stream after the header, 1000 bytes at a
   // time.
   if ((flags & 8) != 0) {
    if (inflateBuffer == null) {
     if (inflateCapacity == int.MinValue)
      inflateBuffer.Capacity = (int)source.Length * 2;
     else inflateBuffer.Capacity = (int)inflateCapacity;
    }
    inflateBuffer.Position = 0;
    inflater = new System.IO.Compression.DeflateStream (source, System.IO.Compression.CompressionMode.Decompress);
    chunkSize = 1000;
    chunk = new byte[chunkSize];
    do {
     bytesRead = inflater.Read (chunk, 0, chunkSize);
     if (bytesRead > 0) inflateBuffer.Write (chunk, 0, bytesRead);
    } while (bytesRead >= chunkSize);
    result = inflateBuffer;
   }
   if (result != null)
    return result.ToArray ();
   // With neither flag set, the bytes after the header are returned unchanged.
   byte[] remaining = new byte[stream.Length - stream.Position];
   stream.Read (remaining, 0, remaining.Length);
   return remaining;
  }
}
}
