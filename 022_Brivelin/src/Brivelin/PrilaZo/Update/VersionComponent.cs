/*
 * Holds one component's file name, four-part version and timestamp, and moves that record to and
 * from a Component XML element. A record can be built from a file on disk, read from XML or
 * copied, and the copy duplicates the version object. WriteToXml writes the date in UTC form, and
 * ReadFromXml parses it back as UTC.
 */
using System;
using System.Diagnostics;
using System.Xml;
using System.Xml.XPath;

namespace Brivelin.PrilaZo.Update {
	/// <summary>
	/// Summary description for VersionComponent.
	/// </summary>
	public class VersionComponent : ICloneable {
		public VersionComponent() {
			m_fileName = string.Empty;
			m_version = null;
			// A local current time; WriteToXml converts it to UTC, while the file constructor
			// stores UTC directly.
			m_dtDate = DateTime.Now;
		}
		
		public VersionComponent(string fileName) {
			m_fileName = fileName;
			FileVersionInfo info = FileVersionInfo.GetVersionInfo(fileName);
			m_version = new VersionInfo(string.Format("{0}.{1}.{2}.{3}", info.FileMajorPart, info.FileMinorPart, info.FileBuildPart, info.FilePrivatePart));
			m_dtDate = System.IO.File.GetLastWriteTimeUtc(fileName);
		}
		
		/// <summary>
		/// Parent is not copied, so a copy belongs to no collection until Add or the collection's
		/// Clone sets it.
		/// </summary>
		public VersionComponent(VersionComponent source) {
			m_fileName = source.m_fileName;
			m_version = (source.m_version == null) ? null : new VersionInfo(source.m_version);
			m_dtDate = source.m_dtDate;
		}
		
		public Object Clone() {
			return new VersionComponent(this);
		}

		#region Properties
		public VersionComponentCollection Parent {
			get { return m_coll; }
			set { m_coll = value; }
		}
		
		public string FileName {
			get { return m_fileName; }
			set { m_fileName = value; }
		}
		
		public VersionInfo Version {
			get { return m_version; }
			set { m_version = value; }
		}
		
		public DateTime Date {
			get { return m_dtDate; }
			set { m_dtDate = value; }
		}
		#endregion
		
		#region Methods

		/// <summary>
		/// Only an element named Component, in any letter case, is read; otherwise false comes back
		/// and nothing changes. The file name is the element's text, Version and Date attributes
		/// are matched case-sensitively, and a missing attribute keeps the current value.
		/// </summary>
		public bool ReadFromXml(XPathNavigator navigator) {
			if (0 == string.Compare(navigator.Name, "Component", true)) {
				XPathNavigator nav = navigator.Clone();
				m_fileName = nav.Value;
				if (nav.HasAttributes) {
					XPathNavigator attrNav = nav.Clone();
					if (attrNav.MoveToFirstAttribute()) {
						do {
							switch (attrNav.Name) {
								case "Version":
									m_version = new VersionInfo(attrNav.Value);
									break;
								case "Date":
									m_dtDate = XmlConvert.ToDateTime(attrNav.Value, XmlDateTimeSerializationMode.Utc);
									break;
							}
						} while (attrNav.MoveToNextAttribute());
					}
				}
				return true;
			}
			return false;
		}
		
		public void WriteToXml(XmlDocument doc, XmlElement parentElement) {
			try {
				XmlElement elem = doc.CreateElement("Component");
				if (m_version != null)
					elem.SetAttribute("Version", m_version.ToString());
				elem.SetAttribute("Date", XmlConvert.ToString(m_dtDate, XmlDateTimeSerializationMode.Utc));
				XmlText elemText = doc.CreateTextNode("Data");
				elemText.Value = m_fileName;
				elem.AppendChild(elemText);
				// The element is attached last, so an exception in an earlier step leaves the
				// parent unchanged and is only logged.
				XmlNode node = parentElement.AppendChild(elem);
			} catch(Exception ex) {
				Logging.Log(this, "Unknown Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}
		#endregion
		
		private VersionComponentCollection m_coll;
		private string m_fileName;
		private VersionInfo m_version;
		private DateTime m_dtDate;
	}
}
