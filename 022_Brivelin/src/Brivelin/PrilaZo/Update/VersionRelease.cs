using System;
using System.Collections;
using System.Xml;
using System.Xml.XPath;

namespace Brivelin.PrilaZo.Update
{
	/// <summary>
	/// A class that stores the information about the different releases of the software.
	/// </summary>
	public class VersionRelease : ICloneable
	{
		#region Constructors and Cloning

		/// <summary>
		/// Initializes a new instance of VersionRelease.
		/// </summary>
		public VersionRelease()
			: this(string.Empty)
		{
		}

		/// <summary>
		/// Initializes a new instance of VersionRelease.
		/// </summary>
		/// <param name="id">String identifier of this VersionRelease</param>
		public VersionRelease(string id)
		{
			identifier = id;
			version = null;
			date = DateTime.Now;
		}

		/// <summary>
		/// Initializes a new copy of a VersionRelease from an existing one.
		/// </summary>
		/// <param name="source">Source VersionRelease to copy.</param>
		public VersionRelease(VersionRelease source)
		{
			foreach (VersionComponent comp in source.Components)
				Components.Add(comp.Clone() as VersionComponent);
			this.parent = source.parent;
			this.identifier = source.identifier;
			this.version = (source.version == null) ? null : new VersionInfo(source.version);
			this.date = source.date;			
		}

		/// <summary>
		/// A cloned copy of this instance.
		/// </summary>
		public object Clone()
		{
			VersionRelease release = new VersionRelease(this);
			return release;
		}
		#endregion

		#region Public Properties

		private VersionComponentCollection components;
		private VersionReleaseCollection parent;
		private string identifier;
		private VersionInfo version;
		private DateTime date;

		/// <summary>
		/// Returns a collection of managed VersionComponent objects.
		/// </summary>
		public VersionComponentCollection Components
		{
			get
			{
				if (components == null)
				{
					components = new VersionComponentCollection();
					components.Parent = this;
				}
				return components;
			}
		}
		
		/// <summary>
		/// Returns or sets the parent collection this release is in.
		/// </summary>
		public VersionReleaseCollection Parent
		{
			get { return parent; }
			set { parent = value; }
		}

		/// <summary>
		/// Returns or sets the VersionRelease identifier.
		/// </summary>
		public string Identifier
		{
			get { return identifier; }
			set { identifier = value; }
		}

		/// <summary>
		/// Returns or sets this version release's version info.
		/// </summary>
		public VersionInfo Version
		{
			get { return version; }
			set { version = value; }
		}

		/// <summary>
		/// Returns or sets this version release's date.
		/// </summary>
		public DateTime Date
		{
			get { return date; }
			set { date = value; }
		}

		#endregion
		
		#region Public Methods
		/// <summary>
		/// Removes the version release from its parent
		/// </summary>
		public void Remove()
		{
			if (parent != null)
			{
				parent.Remove(this);
				parent = null;
			}
		}

		public void ReadFromXml(XPathNavigator navigator)
		{
			try
			{
				XPathNavigator nav1 = navigator.Clone();
				if (nav1.HasAttributes)
				{
					XPathNavigator nav2 = nav1.Clone();
					if (nav2.MoveToFirstAttribute())
					{
						do
						{
							switch (nav2.Name)
							{
								case "Identifier":
									identifier = nav2.Value;
									break;
								case "Version":
									version = new VersionInfo(nav2.Value);
									break;
								case "Date":
									date = XmlConvert.ToDateTime(nav2.Value, XmlDateTimeSerializationMode.Utc);
									break;
							}
						}
						while (nav2.MoveToNextAttribute());
					}
				}

				this.Components.ReadFromXml(navigator);
			}
			catch (Exception ex)
			{
				Logging.Log(this, "PatchData.WriteToXml: {0}", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}

		public void WriteToXml(XmlDocument doc, XmlElement parentElement)
		{
			try
			{
				XmlElement relele = doc.CreateElement("VersionRelease");
				relele.SetAttribute("Identifier", identifier);
				if (version != null)
					relele.SetAttribute("Version", version.ToString());
				relele.SetAttribute("Date", XmlConvert.ToString(date, XmlDateTimeSerializationMode.Utc));

				XmlNode chldnode = parentElement.AppendChild(relele);
				this.Components.WriteToXml(doc, relele);
			}
			catch (Exception ex)
			{
				Logging.Log(this, "VersionRelease.WriteToXml: {0}", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}
		#endregion
	}

	#region Collection Class

	/// <summary>
	/// A collection of VersionRelease objects.
	/// </summary>
	public class VersionReleaseCollection : CollectionBase, ICloneable
	{
		private VersionJournal parent;
		public VersionReleaseCollection()
		{
		}

		/// <summary>
		/// Returns a clone of this instance.
		/// </summary>
		/// <returns>The cloned instance.</returns>
		public object Clone()
		{
			VersionReleaseCollection col = new VersionReleaseCollection();
			col.Parent = this.parent;
			foreach (VersionRelease vr in this.InnerList)
			{
				VersionRelease cvr = ((VersionRelease)vr.Clone());
				cvr.Parent = col;
				col.Add(cvr);
			}
			return col;
		}

		new public VersionRelease this[int index]
		{
			get { return InnerList[index] as VersionRelease; }
			set { InnerList[index] = value; }
		}

		public VersionRelease this[string id]
		{
			get
			{
				foreach (VersionRelease release in InnerList)
					if (string.Compare(release.Identifier, id, true) == 0)
						return release;

				return null;
			}
		}

		/// <summary>
		/// Returns or sets the parent journal this instance is in.
		/// </summary>
		public VersionJournal Parent
		{
			get { return parent; }
			set { parent = value; }
		}

		/// <summary>
		/// Adds a VersionRelease to the collection.
		/// </summary>
		/// <param name="release">Release to add.</param>
		/// <returns>Index of the new release.</returns>
		/// <exception cref="BaseArgumentException" />
		public int Add(VersionRelease release)
		{
			if (Contains(release))
				throw new BaseArgumentException("Can't add a duplicate release: " + release.Identifier);

			release.Parent = this;
			return InnerList.Add(release);
		}

		/// <summary>
		/// Adds an array of releases to the collection.
		/// </summary>
		/// <param name="releases">Array of releases to add.</param>
		/// <exception cref="BaseArgumentNullException" />
		public void Add(VersionRelease[] releases)
		{
			if (releases == null)
			{
				throw new BaseArgumentNullException("The releases");
			}
			foreach (VersionRelease release in releases)
			{
				try
				{
					Add(release);
				}
				catch (Exception ex)
				{
					Logging.Log(this, "VersionReleaseCollection.Add({0})", ex.ToString(), LoggingType.ExceptionCaught);
				}
			}
		}

		/// <summary>
		/// Adds a default release to the collection.
		/// </summary>
		/// <param name="id">Id of release to add.</param>
		public void Add(string id)
		{
			if (!Contains(id))
			{
				VersionRelease release = new VersionRelease(id);
				int index = Add(release);
			}
		}

		/// <summary>
		/// Inserts a release into a particular index location in the collection.
		/// </summary>
		/// <param name="index">Index to insert release at.</param>
		/// <param name="release">Release to insert.</param>
		/// <exception cref="BaseArgumentException" />
		public void Insert(int index, VersionRelease release)
		{
			if (Contains(release))
				throw new BaseArgumentException("Can't add a duplicate release: " + release.Identifier);

			release.Parent = this;
			InnerList.Insert(index, release);
		}

		/// <summary>
		/// Removes a release from the collection.
		/// </summary>
		/// <param name="release">Release to remove.</param>
		public void Remove(VersionRelease release)
		{
			if (Contains(release))
				InnerList.Remove(release);
		}

		/// <summary>
		/// Removes a release from the collection with a particular identifier.
		/// </summary>
		/// <param name="id">Identifier of releases to remove.</param>
		public void Remove(string id)
		{
			VersionRelease release = this[id];
			if (release != null)
			{
				Remove(release);
			}
		}

		/// <summary>
		/// Checks for the existance of a release with the specified identifier.
		/// </summary>
		/// <param name="release">Identifier of release to check for.</param>
		/// <returns>True if the identifiers match, false otherwise.</returns>
		public bool Contains(VersionRelease release)
		{
			foreach (VersionRelease rel in InnerList)
				if (string.Compare(rel.Identifier, release.Identifier, true) == 0)
					return true;

			return false;
		}

		/// <summary>
		/// Checks for the existance of a release with the specified identifier.
		/// </summary>
		/// <param name="id">Identifier of release to check for.</param>
		/// <returns>True if the identifiers match, false otherwise.</returns>
		public bool Contains(string id)
		{
			foreach (VersionRelease rel in InnerList)
				if (string.Compare(rel.Identifier, id, true) == 0)
					return true;

			return false;
		}

		#region XML Serialization

		public void ReadFromXml(XPathNavigator navigator)
		{
			Clear();
			if (navigator.HasChildren)
			{
				if (navigator.MoveToFirstChild())
				{
					ReadChild(navigator);
					while (navigator.MoveToNext())
						ReadChild(navigator);
				}
			}
		}

		private void ReadChild(XPathNavigator nav)
		{
			if (string.Compare(nav.Name, "VersionRelease", true) == 0)
			{
				VersionRelease release = new VersionRelease();
				release.Parent = this;
				release.ReadFromXml(nav);
				int index = Add(release);
			}
		}

		public void WriteToXml(XmlDocument doc, XmlElement parentElement)
		{
			try
			{
				foreach (VersionRelease release in InnerList)
				{
					release.WriteToXml(doc, parentElement);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, "VersionRelease.WriteToXml: {0}", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}
		#endregion
	}
	#endregion
}
