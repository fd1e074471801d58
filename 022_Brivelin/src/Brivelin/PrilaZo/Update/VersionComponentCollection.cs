/*
 * Keeps components unique by file name, compared case-insensitively, and links each back to this
 * collection through its Parent. ReadFromXml clears the list and rebuilds it from the Component
 * children of a node, WriteToXml appends each component's element, and Clone makes deep copies.
 */
using System;
using System.Collections;
using System.Xml;
using System.Xml.XPath;

namespace Brivelin.PrilaZo.Update {
	/// <summary>
	/// Summary description for VersionComponentCollection.
	/// </summary>
	public class VersionComponentCollection : CollectionBase {
		public VersionComponentCollection() {
		}

		public Object Clone() {
			VersionComponentCollection coll = new VersionComponentCollection();
			// Each clone is added through Add, so the copy gets its own Parent links; this
			// collection's own Parent release is not carried over.
			foreach (VersionComponent component in InnerList) {
				VersionComponent newComponent = (VersionComponent)component.Clone();
				newComponent.Parent = coll;
				int res = coll.Add(newComponent);
			}
			return coll;
		}

		public VersionComponent this[int index] {
			get { return InnerList[index] as VersionComponent; }
			// The setter stores straight into the list, without the name check and Parent link
			// that Add applies.
			set { InnerList[index] = value; }
		}
		
		public VersionComponent this[string fileName] {
			get { 
				// Linear, case-insensitive search that returns the first match or null.
				foreach (VersionComponent component in InnerList) {
					if (String.Compare(component.FileName, fileName, true) == 0) return component;
				}
				return null;
			}
		}
		
		public VersionRelease Parent {
			get { return m_Release; }
			set { m_Release = value; }
		}
		
		public int Add(VersionComponent component) {
			if (Contains(component)) throw new BaseArgumentException("A component with the file name already exists : " + component.FileName);
			component.Parent = this;
			return InnerList.Add(component);
		}
		
		public void Add(VersionComponent[] components) {
			if (components == null) throw new BaseArgumentNullException("VersionComponent[] components");
			// An element that throws, such as a duplicate name, is logged and skipped while the
			// rest are still added.
			foreach (VersionComponent component in components) {
				try {
					int result = Add(component);
				} catch (Exception ex) {
					Logging.Log(this, "Unknown Exception", ex.ToString(), LoggingType.ExceptionCaught);
				}
			}
		}
		
		public void Remove(VersionComponent component) {
			// Contains matches by file name, but InnerList.Remove removes only the same instance
			// because VersionComponent does not override Equals, so another object with the same
			// name removes nothing.
			if (Contains(component)) InnerList.Remove(component);
		}

		public bool Contains(VersionComponent component) {
			foreach(VersionComponent comp in InnerList) {
				if (String.Compare(comp.FileName, component.FileName, true) == 0) return true;
			}
			return false;
		}
		
		public void ReadFromXml(XPathNavigator navigator) {
			XPathNavigator nav = navigator.Clone();
			// Existing entries are discarded first, and children that are not Component elements
			// are skipped. A duplicate name makes Add throw out of this method, keeping the
			// components read before it.
			Clear();
			if (nav.HasChildren) {
				if (nav.MoveToFirstChild()) {
					InternalDataToXml(nav);
					while (nav.MoveToNext()) {
						InternalDataToXml(nav);
					}
				}
			}
		}
	
		public void WriteToXml(XmlDocument doc, XmlElement parentElement) {
			try {
				foreach (VersionComponent component in InnerList) {
					component.WriteToXml(doc, parentElement);
				}
			} catch(Exception ex) {
				Logging.Log(this, "Unknown Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}
		
		#region Private Methods
		private void InternalDataToXml(XPathNavigator navigator) {
			XPathNavigator nav = navigator.Clone();
			if (0 == string.Compare(nav.Name, "Component", true)) {
				VersionComponent component = new VersionComponent();
				component.Parent = this;
				bool res = component.ReadFromXml(nav);
				Add(component);
			}
		}
		#endregion
		
		private VersionRelease m_Release;
	}
}
