using System;
using System.IO.Compression;
using System.Security.Policy;
using System.Security.Permissions;
using System.Runtime.Serialization.Formatters.Binary;

using Infragistics.Win.UltraWinTree;

using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Views;

using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.DalraVel;
using Brivelin.CyCore.Collections;
using System.Windows.Forms;

using Brivelin.CyCore.Serialization;

namespace Brivelin.CyCore.Serialization {
    /// <summary>
    /// Description of the serialized format of a Brivelin document.
    /// 
    /// The file format:
    /// 
    /// 6 bytes    with the characters 'cypxai'
    /// 2 bytes    with unsigned/ushort value of 1 ( file version of cyp file)
    /// 2 bytes    with unsigned/ushort value of 2 (serialization type of the compressed or uncompressed file, in binary format
    /// 2 byte     with unsigned/ushort value of the document's type
    /// 2 bytes    with unsigned/ushort value of 0 or 1, depending on if the document is compressed (1) or uncompressed (0)
    /// 4 bytes    With the size in bytes of the file after this header (file size of rest of file - total file size is 18 bytes (this header posistion in the file) + this value).
    /// ? bytes    The content, in binary format as defined by SerializationType above. If ContentType is Compressed, the content is compressed using default compression.
    /// </summary>
    public class CypFile {
        /// <summary>
        /// The header sits at the very start of the file, offset 0.
        /// </summary>
        internal const Int32 HeaderStart = 0;
        /// <summary>
        /// The tag is 6 bytes; with five more fields of 2, 2, 2, 2 and 4 bytes the header is 18
        /// bytes, so a rest size of 1000 gives a file of 1018 bytes.
        /// </summary>
        internal const Int32 TagLength = 6;
        /// <summary>
        /// Written into every header; changing it makes existing files look like a different format
        /// version.
        /// </summary>
        internal const UInt16 FileVersion = 1;
        /// <summary>
        /// Names the binary serialization of the content; readers compare against this value.
        /// </summary>
        internal const UInt16 SerializationType = 2;

        /// <summary>
        /// Basic constructor
        /// </summary>
        public CypFile() {
            
        }
    }
}
