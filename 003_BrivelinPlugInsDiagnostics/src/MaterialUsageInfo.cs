/*
 * Collects, for each material, the places in the loaded application that reference it. A
 * MaterialUsageInfo pairs one material with a list of MaterialUsageInfoEntry records, and its
 * FindUsers rescans every open document and the application-level property sets to rebuild that
 * list. MaterialUsageInfoCollection builds one info per material and runs FindUsers over all of
 * them. Both collections are typed wrappers over CollectionBase that reject null and compare items
 * by reference, and their Clone methods copy each item so the copies can be changed independently.
 */
using System;
using System.Collections.Generic;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Collections;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.Diagnostics
{
	public class MaterialUsageInfo : ICloneable
	{
		private IMaterial					mMaterial;
		private MaterialUsageInfoEntryCollection  mUsers;


		public MaterialUsageInfo(IMaterial material)
		{
			mMaterial = material;
			mUsers = new MaterialUsageInfoEntryCollection();
		}

		/// <summary>
		/// Copy constructor used by Clone: the material reference is shared, while the entry list
		/// is cloned, so adding to or clearing one copy's users leaves the other unchanged.
		/// </summary>
		public MaterialUsageInfo(MaterialUsageInfo source)
		{
			mMaterial = source.mMaterial;
			mUsers = (MaterialUsageInfoEntryCollection) source.mUsers.Clone();
		}

		public object Clone()
		{
			return new MaterialUsageInfo(this);
		}

		public IMaterial Material
		{
			get { return mMaterial; }
		}

		public MaterialUsageInfoEntryCollection Users
		{
			get { return mUsers; }
		}

		public void FindUsers()
		{
			// Previous results are cleared first, so calling FindUsers twice leaves one set of
			// entries, not two.
			if (mUsers == null)
				mUsers = new MaterialUsageInfoEntryCollection();
			else
				mUsers.Clear();

			// search all base documents for usage
			foreach (Document document in Brivelin.CyCore.Application.DocList)
				foreach (BGroup baseGroup in document.DocumentGroup.BaseObjectList)
					foreach (BaseObject baseObject in baseGroup.BaseObjectList)
					{
						// Every matching slot adds an entry without a duplicate check: an object
						// whose material list names the same material three times gets three
						// entries, and an object passing both type tests below is listed under
						// each.
						BConstructionalElement constructionalElement = baseObject as BConstructionalElement;
						if (constructionalElement != null)
						{
							// IMaterial is an interface type, so == here compares references: an
							// equal but separate material object does not count.
							foreach (IMaterial material in constructionalElement.VisualizationMaterials)
								if (material == mMaterial)
									mUsers.Add(new MaterialUsageInfoEntry(baseObject));
						}

						BVisuObject visuObject = baseObject as BVisuObject;
						if (visuObject != null)
						{
							foreach (IMaterial material in visuObject.VisualizationMaterials)
								if (material == mMaterial)
									mUsers.Add(new MaterialUsageInfoEntry(baseObject));
						}

						foreach (BaseProperties baseProperties in baseObject.Properties)
						{
							AECProperties aecProperties = baseProperties as AECProperties;
							if (aecProperties != null)
							{
								// Properties attached to objects inside documents are recorded
								// with defaults false, to tell them apart from the
								// application-level sets scanned below.
								foreach (AECMaterial aecMaterial in aecProperties.Materials)
									if (aecMaterial.VisuMaterial == mMaterial)
										mUsers.Add(new MaterialUsageInfoEntry(baseProperties, false));
							}
						}
					}

			// search all base properties for usage
			foreach (BaseProperties baseProperties in Brivelin.CyCore.Application.BaseProps)
			{
				AECProperties aecProperties = baseProperties as AECProperties;
				if (aecProperties != null)
				{
					foreach (AECMaterial aecMaterial in aecProperties.Materials)
						if (aecMaterial.VisuMaterial == mMaterial)
							mUsers.Add(new MaterialUsageInfoEntry(baseProperties, true));
				}
			}
		}
	}

	public class MaterialUsageInfoCollection : System.Collections.CollectionBase, ICloneable
	{
		public MaterialUsageInfoCollection()
			: base()
		{ }

		/// <summary>
		/// Each material gets an info with an empty user list; FindUsers must be called before
		/// Users reports anything.
		/// </summary>
		public MaterialUsageInfoCollection(IMaterialList materials)
			: base()
		{
			foreach (IMaterial material in materials)
			{
				MaterialUsageInfo info = new MaterialUsageInfo(material);
				Add(info);
			}
		}

		/// <summary>
		/// Deep copy: each info goes through the copy constructor, which also clones its entries.
		/// </summary>
		public object Clone()
		{
			MaterialUsageInfoCollection collection = new MaterialUsageInfoCollection();

			foreach (MaterialUsageInfo info in List)
				collection.Add(new MaterialUsageInfo(info));

			return collection;
		}

		public void Add(MaterialUsageInfo info)
		{
			if (info == null)
				throw new BaseArgumentNullException("info");

			List.Add(info);
		}

		public void AddRange(MaterialUsageInfo[] infos)
		{
			if (infos == null)
				throw new BaseArgumentNullException("infos");

			for (int i = 0; i < infos.Length; ++i)
				Add(infos[i]);
		}

		public void Add(MaterialUsageInfoCollection infos)
		{
			if (infos == null)
				throw new BaseArgumentNullException("infos");

			for (int i = 0; i < infos.Count; ++i)
				Add(infos[i]);
		}

		public void Insert(int index, MaterialUsageInfo info)
		{
			if (info == null)
				throw new BaseArgumentNullException("info");

			List.Insert(index, info);
		}

		public bool Contains(MaterialUsageInfo info)
		{
			if (info == null)
				throw new BaseArgumentNullException("info");

			return IndexOf(info) != -1;
		}

		/// <summary>
		/// Linear search by reference, returning the first match or -1; Contains relies on it.
		/// </summary>
		public int IndexOf(MaterialUsageInfo info)
		{
			if (info == null)
				throw new BaseArgumentNullException("info");

			for (int i = 0; i < Count; ++i)
				if (this[i] == info)
					return i;

			return -1;
		}

		public void Remove(MaterialUsageInfo info)
		{
			if (info == null)
				throw new BaseArgumentNullException("info");

			List.Remove(info);
		}

		public void FindUsers()
		{
			foreach (MaterialUsageInfo info in this)
				info.FindUsers();
		}

		public virtual MaterialUsageInfo this[int index]
		{
			get { return List[index] as MaterialUsageInfo; }
		}

		/// <summary>
		/// Returns the first info whose material has the given GUID, or null when none matches; a
		/// linear scan, so cost grows with the number of materials.
		/// </summary>
		public virtual MaterialUsageInfo this[System.Guid materialGuid]
		{
			get
			{
				foreach (MaterialUsageInfo info in List)
					if (info.Material.GUID == materialGuid)
						return info;

				return null;
			}
		}
	}

	/// <summary>
	/// Records one place that uses a material: either a base object, or a property set with a flag
	/// that FindUsers sets true only for application-level sets; the unused reference stays null.
	/// </summary>
	public class MaterialUsageInfoEntry : ICloneable
	{
		private BaseObject mBaseObject;
		private BaseProperties mBaseProperties;
		private bool mDefaults;

		public MaterialUsageInfoEntry(BaseObject baseObject)
		{
			mBaseObject = baseObject;
			mBaseProperties = null;
			mDefaults = false;
		}

		public MaterialUsageInfoEntry(BaseProperties baseProperties, bool defaults)
		{
			mBaseObject = null;
			mBaseProperties = baseProperties;
			mDefaults = defaults;
		}

		public MaterialUsageInfoEntry(MaterialUsageInfoEntry source)
		{
			mBaseObject = source.mBaseObject;
			mBaseProperties = source.mBaseProperties;
			mDefaults = source.mDefaults;
		}

		public object Clone()
		{
			return new MaterialUsageInfoEntry(this);
		}

		public BaseObject UsingBaseObject
		{
			get { return mBaseObject; }
		}

		public BaseProperties UsingBaseProperties
		{
			get { return mBaseProperties; }
		}

		/// <summary>
		/// True only for entries made from the application-level property list; always false for
		/// object entries.
		/// </summary>
		public bool DefaultBasePropertiess
		{
			get { return mDefaults; }
		}
	}

	public class MaterialUsageInfoEntryCollection : System.Collections.CollectionBase, ICloneable
	{
		public MaterialUsageInfoEntryCollection()
			: base()
		{ }

		/// <summary>
		/// Entries are copied, but the objects and properties they point to are shared with the
		/// source.
		/// </summary>
		public object Clone()
		{
			MaterialUsageInfoEntryCollection collection = new MaterialUsageInfoEntryCollection();

			foreach (MaterialUsageInfoEntry info in List)
				collection.Add(new MaterialUsageInfoEntry(info));

			return collection;
		}

		public void Add(MaterialUsageInfoEntry info)
		{
			if (info == null)
				throw new BaseArgumentNullException("info");

			List.Add(info);
		}

		public void AddRange(MaterialUsageInfoEntry[] infos)
		{
			if (infos == null)
				throw new BaseArgumentNullException("infos");

			for (int i = 0; i < infos.Length; ++i)
				Add(infos[i]);
		}

		public void Add(MaterialUsageInfoEntryCollection infos)
		{
			if (infos == null)
				throw new BaseArgumentNullException("infos");

			for (int i = 0; i < infos.Count; ++i)
				Add(infos[i]);
		}

		public void Insert(int index, MaterialUsageInfoEntry info)
		{
			if (info == null)
				throw new BaseArgumentNullException("info");

			List.Insert(index, info);
		}

		public bool Contains(MaterialUsageInfoEntry info)
		{
			if (info == null)
				throw new BaseArgumentNullException("info");

			return IndexOf(info) != -1;
		}

		public int IndexOf(MaterialUsageInfoEntry info)
		{
			if (info == null)
				throw new BaseArgumentNullException("info");

			for (int i = 0; i < Count; ++i)
				if (this[i] == info)
					return i;

			return -1;
		}

		public void Remove(MaterialUsageInfoEntry info)
		{
			if (info == null)
				throw new BaseArgumentNullException("info");

			List.Remove(info);
		}

		public virtual MaterialUsageInfoEntry this[int index]
		{
			get { return List[index] as MaterialUsageInfoEntry; }
		}
	}
}
