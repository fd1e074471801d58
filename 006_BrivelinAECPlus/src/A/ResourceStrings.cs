/*
 * Loads a string table once from an embedded manifest resource and serves length-prefixed strings
 * from it by offset. The static constructor decodes the resource name from Base64, opens that
 * stream from the executing assembly and hands it to A.FL.L, which fills Data. Get then reads
 * entries from that shared byte array.
 */
using System;

namespace A
{
internal class ResourceStrings
{
    internal static readonly byte[] Data;

    static ResourceStrings()
    {
        if(ResourceStrings.Data==null)
        {
            String name="QUVDUGx1cyQ=";
            byte[] bytes=System.Convert.FromBase64String(name);
            name=System.Text.Encoding.UTF8.GetString(bytes,0,bytes.Length);

            System.IO.Stream stream=
                System.Reflection.Assembly.GetExecutingAssembly().
                GetManifestResourceStream(name);

            ResourceStrings.Data=A.FL.L(97,stream);
         }
    }

 /// <summary>
 /// Returns "#" plus the offset when no table was loaded. Otherwise it reads a length prefix of
 /// one, two or four bytes, chosen by the top two bits of the first byte, then decodes that many
 /// bytes as UTF-16. For example, a prefix of 0x81 0x02 gives (0x01&lt;&lt;8)|0x02 = 258 bytes and
 /// moves the offset forward by 2.
 /// </summary>
 internal static String Get(int offset)
 {
  if(ResourceStrings.Data==null) return "#"+offset;
  int length=0;

  if((ResourceStrings.Data[offset]&128)==0)
{
 length=ResourceStrings.Data[offset];
 offset++;
}

else if((ResourceStrings.Data[offset]&64)==0)
{
 length=(ResourceStrings.Data[offset]& ~128)<<8;
 length|=ResourceStrings.Data[offset+1];
 offset+=2;
}

else
{
 length=(ResourceStrings.Data[offset]& ~192)<<24;
 length|=ResourceStrings.Data[offset+1]<<16;
 length|=ResourceStrings.Data[offset+2]<<8;
 length|=ResourceStrings.Data[offset+3];
 offset+=4;
}

// A zero length returns the empty string without touching the following bytes.
if(length<1)return System.String.Empty;

String text=System.Text.Encoding.Unicode.GetString(ResourceStrings.Data,offset,length);
return String.Intern(text);
}
}
}
