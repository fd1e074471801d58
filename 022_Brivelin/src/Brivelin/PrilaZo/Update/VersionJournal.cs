/*
 * Persists a catalog of releases as an XML file, bzip2-compressed when the path ends in ".bz2".
 * The constructor loads the file at once if it exists, and Releases, created on first use, reads
 * from the loaded document. Saving rebuilds a Catalog document from Releases, and ToXml produces
 * the same text in memory without touching the disk. Load and save failures are logged, not
 * thrown.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.XPath;

using ICSharpCode.SharpZipLib.BZip2;

namespace Brivelin.PrilaZo.Update {
	/// <summary>
	/// Summary description for VersionJournal.
	/// </summary>
	public class VersionJournal {
		public VersionJournal(string fileName) {
			m_strFileName = fileName;
			// The result is ignored; a missing or unreadable file leaves Releases empty.
			bool res = backingStoreLoad();
		}
		
		#region Properties
		public VersionReleaseCollection Releases {
			get {
				if (m_rc == null) {
					m_rc = new VersionReleaseCollection();
					m_rc.Parent = this;
				}
				return m_rc;
			}
		}
		
		public string Path {
			get { return m_strFileName; }
			set { m_strFileName = value; }
		}
		#endregion
		
		#region Public Methods
		public string ToXml() {
			MemoryStream stream = new MemoryStream();
			backingStoreSave(stream);

			// The bytes are decoded as ASCII, so any non-ASCII byte of the UTF-8 output becomes
			// '?'.
			string data = System.Text.Encoding.ASCII.GetString( stream.ToArray() );
			stream.Close();
			return data;
		}
		#endregion
		
		public static readonly char[] CategoryPathSeparators = new char[] { '\\' };
		public static readonly string DefaultPathSeparator = "\\";
		public static readonly char EnumValueSeparator = ':';
		
		#region Private Methods	
		private bool backingStoreLoad() {
			if (!File.Exists(m_strFileName)) return false;
			Stream stream = null;
			try {
				stream = new FileStream(m_strFileName, FileMode.Open, FileAccess.Read, FileShare.None);
				// The whole decompressed stream is copied into memory in 4096-byte chunks until
				// Read returns 0, then rewound so parsing starts at its beginning.
				if (isCompressed) {
					BZip2InputStream bzStream = new BZip2InputStream(stream);
					int iLength;
					MemoryStream backingStore = new MemoryStream();
					byte[] decompressedBuffer = new byte[4096];
					
					do {
						iLength = bzStream.Read(decompressedBuffer, 0, decompressedBuffer.Length);
						backingStore.Write(decompressedBuffer, 0, iLength);
					} while (iLength > 0);
					
					bzStream.Close();
					stream.Close();
					backingStore.Seek(0, SeekOrigin.Begin);
					dataFromXml(backingStore);
				} else {
					dataFromXml(stream);
				}
				// dataFromXml catches its own parse errors, so true means the file was opened and
				// read, not that it parsed.
				return true;
			} catch(Exception ex) {
				Logging.Log(this, "Unknown Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
			finally {
				if (stream != null) stream.Close();
			}
			return false;
		}
		
		private bool backingStoreSave() {
			Stream stream = null;
			try {
				// A read-only flag is cleared so the delete succeeds; the old file is removed
				// before the new one is written.
				if (File.Exists(m_strFileName)) {
					FileAttributes attribs = File.GetAttributes(m_strFileName);
					if ((attribs & FileAttributes.ReadOnly) == FileAttributes.ReadOnly) {
						attribs &= ~FileAttributes.ReadOnly;
						File.SetAttributes(m_strFileName, attribs);
					}
					File.Delete(m_strFileName);
				}
				stream = new FileStream(m_strFileName, FileMode.Create, FileAccess.Write, FileShare.None);

				if (isCompressed) {
					MemoryStream local = new MemoryStream();
					backingStoreSave(local);
					byte[] localBuffer = local.ToArray();
					local.Close();
					
					MemoryStream comp = new MemoryStream();
					BZip2OutputStream stm = new BZip2OutputStream(comp);
					stm.Write(localBuffer, 0, localBuffer.Length);
					// Closing the compressor before ToArray flushes its final block into comp, so
					// compBuffer holds the complete bzip2 stream, which BinaryWriter writes as raw
					// bytes with no length prefix.
					stm.Close();
					byte[] compBuffer = comp.ToArray();
					stm.Close();
					comp.Close();
					
					BinaryWriter writer = new BinaryWriter(stream);
					writer.Write(compBuffer);
				} else {
					backingStoreSave(stream);
				}
				return true;
			} catch(Exception ex) {
				Logging.Log(this, "Unknown Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
			finally {
				if (stream != null) {
					stream.Close();
				}
			}
			return false;
		}

		private void dataFromXml(Stream stream) {
			try {
				XmlDocument doc = new XmlDocument();
				// With no resolver, external resources referenced by the file, such as DTDs, are
				// not fetched.
				doc.XmlResolver = null;
				doc.Load(stream);
				XPathNavigator nav = doc.CreateNavigator();
				// If there is no next sibling, MoveToNext returns false and leaves the navigator
				// on the first child, so Releases reads from that node.
				bool res = nav.MoveToFirstChild();
				nav.MoveToNext();
				Releases.ReadFromXml(nav);
			} catch(Exception ex) {
				Logging.Log(this, "Unknown Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}
		
		private void backingStoreSave(Stream stream) {
			try {
				XmlDocument doc = new XmlDocument();
				XmlElement rootElem = doc.CreateElement("Catalog");
				XmlNode rootNode = doc.AppendChild(rootElem);
				XmlDeclaration declaration = doc.CreateXmlDeclaration("1.0","UTF-8",null);
				XmlNode declNode = doc.InsertBefore(declaration, rootElem);
				Releases.WriteToXml(doc, rootElem);
				doc.Save(stream);
			} catch(Exception ex) {
				Logging.Log(this, "Unknown Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}
		#endregion
		
		#region Private Properties
		private bool isCompressed {
			// The test is case-sensitive, so "journal.BZ2" is read and written as plain XML.
			get { return m_strFileName.EndsWith(".bz2"); }
		}
		#endregion
		
		private string m_strFileName;
		private VersionReleaseCollection m_rc;
	}
}
