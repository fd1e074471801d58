namespace Brivelin.CyCatalog.Addresses {
	/// <summary>
	/// Describes a data handler which manages addresses.
	/// </summary>
	public class AddressDataHandler {
		private Brivelin.CyCore.Collections.StringObjectDictionary categories = new Brivelin.CyCore.Collections.StringObjectDictionary(); // <string, string> = <ID, Bezeichnung>

		private Brivelin.CyCore.Collections.StringObjectDictionary mainCategories = new Brivelin.CyCore.Collections.StringObjectDictionary(); // <string, string> = <ID, Bezeichnung>
		private Brivelin.CyCore.Collections.StringObjectDictionary occupationGroups = new Brivelin.CyCore.Collections.StringObjectDictionary(); // <string, BusinessSegmentInfo> = <ID, BusinessSegmentInfo>
		private Brivelin.CyCore.Collections.StringObjectDictionary federalStates = new Brivelin.CyCore.Collections.StringObjectDictionary(); // <string, string> = <ID, Bezeichnung>
		private Brivelin.CyCore.Collections.StringObjectDictionary occupations = new Brivelin.CyCore.Collections.StringObjectDictionary(); // <string, string> = <ID, Bezeichnung>

		private string databasePath;

		/// <summary>
		/// Multi-valued attributes hold ids joined by this character, for example "3;7;12". Reading
		/// and writing must use the same separator.
		/// </summary>
		private const char sep = ';'; // many keys can be provided with a single attribute by seperating them with a ";"

		/// <summary>
		/// The address elements: the children of DocumentElement and of its MapBusiness element, where
		/// AddAdressToDatabase saves.
		/// </summary>
		private const string addressNodesXPath = "/DocumentElement/*[not(self::MapBusiness)] | /DocumentElement/MapBusiness/*";

		/// <summary>
		/// Initializes a new instance of the <see cref="AddressDataHandler"/> class.
		/// </summary>
		public AddressDataHandler() {
			// Without a configured database path every dictionary stays empty and databasePath
			// stays null. The read methods then return empty lists.
			if (Brivelin.PrilaZo.GlobalConfig.DatabasePath != null) {
				databasePath = System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.DatabasePath, "200_Addresses/CAT_Adressen.xml");
				// Categories and occupations have to be loaded before ReadOccupationGroups,
				// because it resolves group ids through these dictionaries.
				categories = GetCategories(false);
				mainCategories = GetCategories(true);
				occupations = GetOccupations();
				ReadOccupationGroups();
				// Federal states are loaded last, and GetAddressData resolves region ids through
				// them. Addresses therefore have to be read only after construction.
				federalStates = GetFederalStates();
			}
		}

		/// <summary>
		/// Reads the occupation groups.
		/// </summary>
		private void ReadOccupationGroups() {
			// 200 addresses
			string path_bt = System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.DatabasePath, "200_Addresses/BT_Einstellungen.xml");

			if (!string.IsNullOrEmpty(path_bt) && System.IO.File.Exists(path_bt)) {
				System.Xml.XPath.XPathDocument doc_bt = new System.Xml.XPath.XPathDocument(path_bt);
				System.Xml.XPath.XPathNodeIterator businesses = doc_bt.CreateNavigator().Select("/DocumentElement//Businesses");

				while (businesses.MoveNext()) {
					string id = businesses.Current.GetAttribute("intBusinessID", "");

					if (!string.IsNullOrEmpty(id)) {
						// If an id appears twice, only the first entry is kept.
						if (!occupationGroups.ContainsKey(id)) {
							// The attributes hold ';'-separated id lists. Ids that are unknown or
							// empty are dropped by GetOccupations.
							System.Collections.Generic.List<string> occupationIds = new System.Collections.Generic.List<string>(businesses.Current.GetAttribute("lstOccupationIDs", "").Split(sep));
							BusinessSegmentInfo occupation = new BusinessSegmentInfo(GetOccupations(occupationIds, occupations), id);

							occupation.Categories = GetOccupations(new System.Collections.Generic.List<string>(businesses.Current.GetAttribute("lstCategoryIDs", "").Split(sep)), categories);
							occupation.MainCategories = GetOccupations(new System.Collections.Generic.List<string>(businesses.Current.GetAttribute("lstMainCategoryIDs", "").Split(sep)), mainCategories);

							occupationGroups.Add(id, occupation);
						}
					}
				}
			}
		}

		/// <summary>
		/// Gets the categories.
		/// </summary>
		/// <param name="mainCategories">If true, the main categories are returned.</param>
		/// <returns>A dictionary containing the requested data.</returns>
		public static Brivelin.CyCore.Collections.StringObjectDictionary GetCategories(bool mainCategories) {
			Brivelin.CyCore.Collections.StringObjectDictionary resultDic = new Brivelin.CyCore.Collections.StringObjectDictionary();
			string path_categories = System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.DatabasePath, "200_Addresses/CAT_Kategorien.xml");

			if (!string.IsNullOrEmpty(path_categories)) {
				if (System.IO.File.Exists(path_categories)) {
					System.Xml.XPath.XPathDocument doc_categories = new System.Xml.XPath.XPathDocument(path_categories);
					System.Xml.XPath.XPathNavigator nav_categories = doc_categories.CreateNavigator();
					System.Xml.XPath.XPathNodeIterator nit_categories = null;

					if (mainCategories)
						nit_categories = nav_categories.Select("/DocumentElement/Hauptkategorien");
					else
						nit_categories = nav_categories.Select("/DocumentElement/Kategorien");

					// Entries without an id are skipped, and when an id is duplicated the first
					// label wins.
					while (nit_categories.MoveNext()) {
						string id = nit_categories.Current.GetAttribute("intOccupationGroupID", "");

						if (!string.IsNullOrEmpty(id)) {
							if (!resultDic.ContainsKey(id))
								resultDic.Add(id, nit_categories.Current.GetAttribute("Bezeichnung", ""));
						}
					}
				}
			}

			return resultDic;
		}

		/// <summary>
		/// Gets the occupations.
		/// </summary>
		/// <returns>A dictionary containing the requested data.</returns>
		private Brivelin.CyCore.Collections.StringObjectDictionary GetOccupations() {
			Brivelin.CyCore.Collections.StringObjectDictionary resultDic = new Brivelin.CyCore.Collections.StringObjectDictionary();
			string path_bt = System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.DatabasePath, "200_Addresses/BT_Einstellungen.xml");

			if (!string.IsNullOrEmpty(path_bt)) {
				if (System.IO.File.Exists(path_bt)) {
					System.Xml.XPath.XPathDocument doc_bt = new System.Xml.XPath.XPathDocument(path_bt);
					System.Xml.XPath.XPathNodeIterator nit_bt = doc_bt.CreateNavigator().Select("/DocumentElement//Occupations");

					while (nit_bt.MoveNext()) {
						string id = nit_bt.Current.GetAttribute("intOccupationGroupID", "");

						if (!string.IsNullOrEmpty(id)) {
							if (!resultDic.ContainsKey(id))
								resultDic.Add(id, nit_bt.Current.GetAttribute("Bezeichnung", ""));
						}
					}
				}
			}

			return resultDic;
		}

		/// <summary>
		/// Gets the federal states.
		/// </summary>
		/// <returns>A dictionary containing the requested data.</returns>
		public Brivelin.CyCore.Collections.StringObjectDictionary GetFederalStates() {
			Brivelin.CyCore.Collections.StringObjectDictionary resultDic = new Brivelin.CyCore.Collections.StringObjectDictionary();
			string path_regions = System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.DatabasePath, "200_Addresses/BT_Regionen.xml");

			if (!string.IsNullOrEmpty(path_regions)) {
				if (System.IO.File.Exists(path_regions)) {
					System.Xml.XPath.XPathDocument doc_regions = new System.Xml.XPath.XPathDocument(path_regions);
					System.Xml.XPath.XPathNodeIterator nit_regions = doc_regions.CreateNavigator().Select("/DocumentElement/Regions");

					while (nit_regions.MoveNext()) {
						string id = nit_regions.Current.GetAttribute("intOccupationGroupID", "");

						if (!string.IsNullOrEmpty(id)) {
							if (!resultDic.ContainsKey(id))
								resultDic.Add(id, nit_regions.Current.GetAttribute("Bezeichnung", ""));
						}
					}
				}
			}

			return resultDic;
		}

		/// <summary>
		/// Reads the address data.
		/// </summary>
		/// <returns>A <see cref="System.Collections.Generic.List`1">List</see> of <see cref="AddressData"/> instances.</returns>
		public System.Collections.Generic.List<AddressData> ReadAddressData() {
			System.Collections.Generic.List<AddressData> resultList = new System.Collections.Generic.List<AddressData>();

			if (!string.IsNullOrEmpty(databasePath)) {
				if (System.IO.File.Exists(databasePath)) {
					System.Xml.XPath.XPathDocument doc_business = new System.Xml.XPath.XPathDocument(databasePath);
					// Each address element becomes one AddressData, whatever its element name.
					System.Xml.XPath.XPathNodeIterator nit_business = doc_business.CreateNavigator().Select(addressNodesXPath);

					while (nit_business.MoveNext()) {
						resultList.Add(GetAddressData(nit_business.Current));
					}
				}
			}

			return resultList;
		}

		/// <summary>
		/// Reads the addresses which match the filter settings.
		/// </summary>
		/// <param name="filter">An <see cref="AddressDataFilter"/> instance containing the search settings.</param>
		/// <returns>A <see cref="System.Collections.Generic.List`1">List</see> of <see cref="AddressData"/> instances.</returns>
		public System.Collections.Generic.List<AddressData> ReadFilteredAddressData(AddressDataFilter filter) {
			System.Collections.Generic.List<AddressData> resultList = new System.Collections.Generic.List<AddressData>();

			if (!string.IsNullOrEmpty(databasePath)) {
				if (System.IO.File.Exists(databasePath)) {
					System.Xml.XPath.XPathDocument doc_business = new System.Xml.XPath.XPathDocument(databasePath);
					System.Xml.XPath.XPathNodeIterator nit_root = doc_business.CreateNavigator().Select(addressNodesXPath);

					// Each address is tested on its own. Its first "Occupationgroup" child
					// supplies the ids for the region, occupation and category filters.
					while (nit_root.MoveNext()) {
						System.Xml.XPath.XPathNodeIterator map_businesses = nit_root.Current.Select("Occupationgroup");
						map_businesses.MoveNext();

						FilterListType(map_businesses.Current, filter, nit_root.Current, resultList);
					}
				}
			}

			return resultList;
		}

		/// <summary>
		/// Filters the type of the list.
		/// </summary>
		/// <param name="nav_businesses">The business navigator.</param>
		/// <param name="filter">The filter.</param>
		/// <param name="nav_list">The list navigator.</param>
		/// <param name="resultList">The result list.</param>
		private void FilterListType(System.Xml.XPath.XPathNavigator nav_businesses, AddressDataFilter filter, System.Xml.XPath.XPathNavigator nav_list, System.Collections.Generic.List<AddressData> resultList) {
			// AREA FILTER
			if (ListContainsValue(nav_businesses.Select("intRegionIDs"), filter.FederaleStates)) {
				// OCCUPATION FILTER
				if (ListContainsValue(nav_businesses.Select("lstOccupationIDs"), filter.BusinessFilter.Names)) {
					// CATEGORIES FILTER
					if (ListContainsValue(nav_businesses.Select("lstCategoryIDs"), filter.BusinessFilter.Categories)) {
						// MAIN CATEGORIES FILTER
						if (ListContainsValue(nav_businesses.Select("lstMainCategoryIDs"), filter.BusinessFilter.MainCategories)) {
							AddressData tmpAddressData = GetAddressData(nav_list);

							// NAME FILTER
							if (tmpAddressData.Name.ToLower().Contains(filter.Name.ToLower()) ||
								tmpAddressData.FirstName.ToLower().Contains(filter.Name.ToLower()) ||
								tmpAddressData.Company.ToLower().Contains(filter.Name.ToLower())) {
								// POSTAL CODE FILTER
								if (FilterPostalCode(tmpAddressData.PostalCode, filter)) {
									resultList.Add(GetAddressData(nav_list));
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Filters the postal code.
		/// </summary>
		/// <param name="postalCode">The postal code.</param>
		/// <param name="filter">The filter settings.</param>
		/// <returns>true, if the postal code range matches the min/max postal codes provided in the filter argument.</returns>
		private bool FilterPostalCode(string postalCode, AddressDataFilter filter) {
			if (filter.PostalCodeSearchOptions == PostalCodeSearchOption.All)
				return true;

			if (string.IsNullOrEmpty(postalCode))
				return false;

			// Short codes are padded on the right with zeros up to five digits, so "123" becomes
			// "12300" and "8" becomes "80000" before the comparison.
			while (postalCode.Length < 5)
				postalCode = postalCode.Insert(postalCode.Length, "0");

			// Only the first five characters count, so "123456" is compared as 12345.
			string tmpStr = postalCode.Substring(0, 5);

			try {
				int postalCodeInt = System.Convert.ToInt32(tmpStr);
				int postalCodeMinInt = System.Convert.ToInt32(filter.PostalCodeMin);
				int postalCodeMaxInt = System.Convert.ToInt32(filter.PostalCodeMax);

                // The range includes both ends: with min "10000" and max "20000", 10000, 15000 and
                // 20000 all match, and 20001 does not.
                if (postalCodeInt >= postalCodeMinInt && postalCodeInt < postalCodeMaxInt ||
					postalCodeInt == postalCodeMaxInt)
					return true;
			}
			catch {
				return false;
			}

			return false;
		}

		/// <summary>
		/// Checks whether a list of required values is part of a set of existing values.
		/// This method is used to filter address records.
		/// </summary>
		/// <param name="nit_list">A <see cref="System.Xml.XPath.XPathNodeIterator">XPathNodeIterator</see> instance containing existing list values.</param>
		/// <param name="list">A list containing required values for filtering.</param>
		/// <returns>true, if one of the existing values is part of the list or the list is empty, false otherwise.</returns>
		private bool ListContainsValue(System.Xml.XPath.XPathNodeIterator nit_list, System.Collections.Generic.List<string> list) {
			nit_list.MoveNext();
			// An empty filter list accepts every address. A non-empty list needs at least one id
			// in the attribute to match exactly, as text.
			bool tmpFilter = (list.Count > 0 ? false : true); // if no value was selected, this assigns a default OK (otherwise it would stay false - all addresses will be removed)
			// The ids are read from the "intOccupationGroupID" attribute of the first selected
			// node, split on ';'. An empty attribute yields one empty string, which matches only
			// if the filter list holds "".
			string[] tmpOccupations = nit_list.Current.GetAttribute("intOccupationGroupID", "").Split(sep);

			foreach (string occupation in tmpOccupations) {
				if (list.Contains(occupation)) {
					tmpFilter = true;
					break;
				}
			}

			return tmpFilter;
		}

		/// <summary>
		/// Gets the business segments.
		/// That means occupations which typically are involved in work placement
		/// and career guidance activities.
		/// </summary>
		/// <returns>A list of occupations involved in work placement and career guidance activities.</returns>
		public System.Collections.Generic.List<BusinessSegmentInfo> GetBusinessSegments() {
			System.Collections.Generic.List<BusinessSegmentInfo> result = new System.Collections.Generic.List<BusinessSegmentInfo>();

			// The segments are returned in the order of the dictionary's entries.
			foreach (Brivelin.CyCore.Collections.StringObjectPair pair in occupationGroups) {
				BusinessSegmentInfo bsInfo = pair.Value as BusinessSegmentInfo;
				result.Add(bsInfo);
			}

			return result;
		}

		/// <summary>
		/// Adds the address to database.
		/// </summary>
		/// <param name="data">The AddressData instance containing specific address data.</param>
		/// <param name="doc">An XML document which contains all addresses.</param>
		public void AddAdressToDatabase(AddressData data, System.Xml.XmlDocument doc) {
			System.Xml.XmlElement tmpElement = GetAddressDataXmlNode(data, doc);
			System.Xml.XmlNode parentNode = doc.SelectSingleNode("/DocumentElement");
			System.Xml.XmlNode mapBusinessNode = null;

			// All addresses are kept under a single MapBusiness element, which is created the
			// first time an address is saved.
			foreach (System.Xml.XmlNode node in parentNode.ChildNodes) {
				if (node.Name == "MapBusiness") {
					mapBusinessNode = node;
					break;
				}
			}

			if (mapBusinessNode == null) {
				mapBusinessNode = doc.CreateNode(System.Xml.XmlNodeType.Element, "", "MapBusiness", "");
				parentNode.AppendChild(mapBusinessNode);
			}

			mapBusinessNode.AppendChild(tmpElement);
			// The file is saved after every single address, so saving a list writes the file once
			// per entry.
			doc.Save(databasePath);
		}

		/// <summary>
		/// Replaces the old addresses with new addresses.
		/// </summary>
		/// <param name="addresses">The new addresses.</param>
		public void ReplaceAddresses(System.Collections.Generic.List<AddressData> addresses) {
			System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
			doc.Load(databasePath);

			System.Xml.XmlNode parentNode = doc.SelectSingleNode("/DocumentElement");
			// Only the first MapBusiness node is removed. Its addresses are then rebuilt from the
			// list passed in.
			System.Xml.XmlNode childNode = parentNode.SelectSingleNode("MapBusiness");

			if (childNode != null)
				parentNode.RemoveChild(childNode);

			foreach (AddressData data in addresses) {
				AddAdressToDatabase(data, doc);
			}

			// With an empty list, AddAdressToDatabase never runs and never saves, so the removal
			// has to be saved here.
			if (addresses.Count == 0)
				doc.Save(databasePath);
		}

		/// <summary>
		/// Adds a new occupation group.
		/// </summary>
		/// <param name="occupation">The occupation name.</param>
		/// <returns>The new business segment info or null if this occupation already exists.</returns>
		public BusinessSegmentInfo AddOccupationGroup(string occupation) {
            // check if the occupation group was already added (if it doesn't exist in the database yet)
			BusinessSegmentInfo tmpBusinessSegmentInfo = null;

			if (!string.IsNullOrEmpty(occupation)) {
				if (!categories.ContainsValue(occupation)) {
					foreach (Brivelin.CyCore.Collections.StringObjectPair pair in occupationGroups) {
						BusinessSegmentInfo bsInfo = pair.Value as BusinessSegmentInfo;

						if (bsInfo != null) {
							if (bsInfo.Names[0] == occupation)
								return null;
						}
					}

					// find new key
					while (occupationGroups.ContainsKey(tmpOccupationId.ToString()))
						tmpOccupationId += 1;

					tmpBusinessSegmentInfo = new BusinessSegmentInfo(occupation, tmpOccupationId.ToString());

					int tmpResult = occupationGroups.Add(tmpOccupationId.ToString(), tmpBusinessSegmentInfo);

					// add to database
					string path_occupations = System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.DatabasePath, "200_Addresses/BT_Einstellungen.xml");

					System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
					doc.Load(path_occupations);
					System.Xml.XmlNode parentNode = doc.DocumentElement;
					System.Xml.XmlElement occupationElement = doc.CreateElement("Occupationgroup");

					occupationElement.SetAttribute("intOccupationGroupID", tmpOccupationId.ToString());
					occupationElement.SetAttribute("Bezeichnung", occupation);

					System.Xml.XmlNode node1 = parentNode.AppendChild(occupationElement);

					doc.Save(path_occupations);
				}
			}

			return tmpBusinessSegmentInfo;
		}

		/// <summary>
		/// Changes an occupation group name.
		/// </summary>
		/// <param name="newOccupation">The information for the group which is supposed to be changed.</param>
		public void ChangeOccupationGroup(BusinessSegmentInfo newOccupation) {
			for (int i = 0; i < occupationGroups.Count; i++) {
				Brivelin.CyCore.Collections.StringObjectPair pair = occupationGroups[i];
				BusinessSegmentInfo bsInfo = pair.Value as BusinessSegmentInfo;

				if (bsInfo != null) {
					if (bsInfo.Name == newOccupation.Name) {
						bsInfo = newOccupation;
						categories.Add(tmpCategoryId.ToString(), newOccupation);

						string path_occupationsAndCategories = System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.DatabasePath, "200_Addresses/CAT_Kategorien.xml");

						System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
						doc.Load(path_occupationsAndCategories);

						System.Xml.XPath.XPathNavigator nav = doc.CreateNavigator();
						string xPathExpression = "/DocumentElement/Kategorien[@Kategorie_ID='<PLACEHOLDER>']";
						string replacedExpression = xPathExpression.Replace("<PLACEHOLDER>", bsInfo.ID);
						System.Xml.XPath.XPathNodeIterator nit = nav.Select(replacedExpression);

						if (nit.MoveNext())
							nit.Current.DeleteSelf();

						System.Xml.XmlNode parentNode = doc.DocumentElement;
						System.Xml.XmlElement occupationsElement = doc.CreateElement("Kategorien");

						occupationsElement.SetAttribute("intOccupationGroupID", tmpCategoryId.ToString());
						occupationsElement.SetAttribute("Bezeichnung", newOccupation.Name);
						parentNode.AppendChild(occupationsElement);

						doc.Save(path_occupationsAndCategories);

						return;
					}
				}
			}
		}

		/// <summary>
		/// Adds a new address category.
		/// </summary>
		/// <param name="category">The new address category name.</param>
		public void AddCategory(string category) {
			if (!string.IsNullOrEmpty(category)) {
				// Category names must be unique, and a name that is already present is ignored.
				if (!categories.ContainsValue(category)) {
					// find new key
					while (categories.ContainsKey(tmpCategoryId.ToString()))
						tmpCategoryId += 1;

					int tmpResult = categories.Add(tmpCategoryId.ToString(), category);

					// add to database
					string path_categories = System.IO.Path.Combine(Brivelin.PrilaZo.GlobalConfig.DatabasePath, "200_Addresses/CAT_Kategorien.xml");

					System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
					doc.Load(path_categories);
					System.Xml.XmlNode parentNode = doc.DocumentElement;
					// The new category is appended under the document element, with its id
					// and label as attributes.
					System.Xml.XmlElement categoryElement = doc.CreateElement("Kategorien");

					categoryElement.SetAttribute("intOccupationGroupID", tmpCategoryId.ToString());
					categoryElement.SetAttribute("Bezeichnung", category);

					System.Xml.XmlNode node1 = parentNode.AppendChild(categoryElement);

					doc.Save(path_categories);
				}
			}
		}

		/// <summary>
		/// Gets the address data.
		/// </summary>
		/// <param name="nav">The navigator which assigns fixed types for address data retrieval from xml documents.</param>
		/// <returns>An <see cref="AddressData"/> instance containing the requested data.</returns>
		private AddressData GetAddressData(System.Xml.XPath.XPathNavigator nav) {
			AddressData result = new AddressData();

			result.JobTitle = nav.GetAttribute("Funktion", "");
			result.Company = nav.GetAttribute("Institution", "");
			result.FirstName = nav.GetAttribute("Name2", "");
			result.Name = nav.GetAttribute("Bezeichnung", "");
			result.Address = nav.GetAttribute("Strasse", "");
			result.PostalCode = nav.GetAttribute("PLZ", "");
			result.Town = nav.GetAttribute("Ort", "");
			result.Phone = nav.GetAttribute("Telefon", "");
			result.Fax = nav.GetAttribute("Fax", "");
			result.EMail = nav.GetAttribute("EMail", "");
			result.Url = nav.GetAttribute("URL", "");
			result.Comment = nav.GetAttribute("Bemerkung", "");

			// The regions are first resolved from the address element's own attribute. Empty
			// entries, for example from a trailing ';', are skipped.
			System.Collections.Generic.List<string> tmpRegions = new System.Collections.Generic.List<string>(nav.GetAttribute("intRegionIDs", "").Split(sep));

            // behält nur die korrekten Regionen ohne Leerstellen
			foreach (string region in tmpRegions) {
				object federalState = string.IsNullOrEmpty(region) ? null : federalStates.GetByKey(region);
				if (federalState != null) {
					result.WorkingRadius.Add(federalState.ToString());
				}
			}

			System.Xml.XPath.XPathNodeIterator occupationGroupNames = nav.Select("Occupationgroup");

			if (occupationGroupNames.MoveNext()) {
				System.Xml.XPath.XPathNodeIterator namesIt = occupationGroupNames.Current.Select("lstOccupationIDs");

				if (namesIt.MoveNext()) {
					BusinessSegmentInfo tmp = new BusinessSegmentInfo(GetOccupations(new System.Collections.Generic.List<string>(namesIt.Current.GetAttribute("intOccupationGroupID", "").Split(sep)), occupations),
																	 occupationGroupNames.Current.GetAttribute("intOccupationGroupID", ""));

					// retrieves the categories
					namesIt = occupationGroupNames.Current.Select("lstCategoryIDs");

					if (namesIt.MoveNext())
						tmp.Categories = GetOccupations(new System.Collections.Generic.List<string>(namesIt.Current.GetAttribute("intOccupationGroupID", "").Split(sep)), categories);

					// retrieves the main categories
					namesIt = occupationGroupNames.Current.Select("lstMainCategoryIDs");

					if (namesIt.MoveNext())
						tmp.MainCategories = GetOccupations(new System.Collections.Generic.List<string>(namesIt.Current.GetAttribute("intOccupationGroupID", "").Split(sep)), mainCategories);

                    // retrieves the action radius
                    namesIt = occupationGroupNames.Current.Select("intRegionIDs");

                    // When the nested intRegionIDs node exists, it replaces the regions read above
                    // rather than adding to them.
                    if (namesIt.MoveNext())
                        result.WorkingRadius = GetOccupations(new System.Collections.Generic.List<string>(namesIt.Current.GetAttribute("intOccupationGroupID", "").Split(sep)), federalStates);

                    result.BusinessesInfo = tmp;
				}
			}

			// A missing or non-numeric "bolTemporaryInactive" leaves 0, which is then cast to
			// WorkingStatus.
			int activated = 0;
			string activated_value = nav.GetAttribute("bolTemporaryInactive", "");

			if (!string.IsNullOrEmpty(activated_value)) {
				try {
					activated = System.Xml.XmlConvert.ToInt32(activated_value);
				}
				catch {
				}
			}

			result.WorkingStatus = (WorkingStatus)activated;

			System.IO.MemoryStream dataStream = null;

			System.Xml.XPath.XPathNavigator navClone = nav.Clone();
			// The navigator is cloned so that moving to the child does not shift the caller's
			// navigator.
			bool navCloneSuccess = navClone.MoveToChild("MapField", "");
			// If no MapField child exists, the clone stays on the address element and reads that
			// element's own MapField attribute. This is usually empty, so no logo is set.
			string navCloneValue = navClone.GetAttribute("MapField", "");

			// Base64 or image errors are swallowed, so a damaged logo leaves Logo null instead of
			// stopping the whole load.
			try {
				dataStream = new System.IO.MemoryStream(System.Convert.FromBase64String(navCloneValue));
				// Logo attribute could throw a format exception (Base-64 string length must be 4):
				if (dataStream.Length > 0)
					using (System.Drawing.Image tmpLogo = System.Drawing.Image.FromStream(dataStream))
						result.Logo = new System.Drawing.Bitmap(tmpLogo);
			}
			catch {
			}
			finally {
				// The stream is closed even when decoding fails.
				if (dataStream != null)
					dataStream.Close();
			}

			return result;
		}

		/// <summary>
		/// Gets the occupations (terms) which corresponds to a list of occupation ids.
		/// </summary>
		/// <param name="ids">The list of ids.</param>
		/// <param name="varInfo">A dictionary containing all occupation names.</param>
		/// <returns>The list of corresponding occupation (term) names.</returns>
		private System.Collections.Generic.List<string> GetOccupations(System.Collections.Generic.List<string> ids, Brivelin.CyCore.Collections.StringObjectDictionary varInfo) {
			System.Collections.Generic.List<string> result = new System.Collections.Generic.List<string>();

			foreach (string occupation in ids) {
				if (!string.IsNullOrEmpty(occupation)) {
					object tmpInfo = varInfo.GetByKey(occupation);

					if (tmpInfo != null)
						result.Add(tmpInfo.ToString());
				}
			}

			return result;
		}

		/// <summary>
		/// Gets the occupation groups.
		/// </summary>
		/// <param name="id">The id to the corresponding row in the table "Occupationgroups".</param>
		/// <returns>The list of corresponding occupation name.</returns>
		private System.Collections.Generic.List<string> GetOccupationGroups(string id) {
			System.Collections.Generic.List<string> result = new System.Collections.Generic.List<string>();

			if (!string.IsNullOrEmpty(databasePath)) {
				if (System.IO.File.Exists(databasePath)) {
					System.Xml.XPath.XPathNavigator nav = new System.Xml.XPath.XPathDocument(databasePath).CreateNavigator();

					bool tmp = nav.Select("/DocumentElement/MapOccupationgroup").MoveNext();
					string xpath = "/DocumentElement/MapOccupationgroup[@intOccupationgroupID='<PLACEHOLDER>']";

					// The id may hold several ';'-separated ids. Each one adds at most one label,
					// and a label is added only when the attribute matches exactly.
					foreach (string placeholder in id.Split(sep)) {
						string replacedExpression = xpath.Replace("<PLACEHOLDER>", placeholder);
						System.Xml.XPath.XPathNodeIterator nit = nav.Select(replacedExpression);

						while (nit.MoveNext()) {
							if (nit.Current.GetAttribute("intOccupationGroupID", "") == placeholder) {
								result.Add(nit.Current.GetAttribute("Bezeichnung", ""));
								break;
							}
						}
					}
				}
			}

			return result;
		}

		/// <summary>
		/// Gets the XML representation of the address data.
		/// </summary>
		/// <param name="data">The address data.</param>
		/// <param name="doc">The XML document.</param>
		/// <returns>An <see cref="System.Xml.XmlElement"/> instance containing the result.</returns>
		private System.Xml.XmlElement GetAddressDataXmlNode(AddressData data, System.Xml.XmlDocument doc) {
			System.Xml.XmlElement result = doc.CreateElement("MapPresence");

			result.SetAttribute("Funktion", data.JobTitle);
			result.SetAttribute("Institution", data.Company);
			result.SetAttribute("Bezeichnung", data.Name);
			result.SetAttribute("Name2", data.FirstName);
            result.SetAttribute("Strasse", data.Address);
			result.SetAttribute("PLZ", data.PostalCode);
			result.SetAttribute("Ort", data.Town);
			result.SetAttribute("Telefon", data.Phone);
			result.SetAttribute("Fax", data.Fax);
			result.SetAttribute("EMail", data.EMail);
			result.SetAttribute("URL", data.Url);
			result.SetAttribute("Bemerkung", data.Comment);
			// The status is written as its integer value, which GetAddressData parses with
			// XmlConvert.
			result.SetAttribute("bolTemporaryInactive", ((int)data.WorkingStatus).ToString());

            GetXmlNodeValues(data, doc, result);

			System.IO.MemoryStream stream = new System.IO.MemoryStream();

			if (data.Logo != null) {
				data.Logo.Save(stream, System.Drawing.Imaging.ImageFormat.Png);

				// The logo is always stored as PNG, encoded as Base64 in the MapField attribute of
				// a MapField child. GetAddressData reads it back from there.
				string str = System.Convert.ToBase64String(stream.ToArray());
				System.Xml.XmlElement element = doc.CreateElement("MapField");

				element.SetAttribute("MapField", str);

				result.AppendChild(element);
				stream.Close();
			}

			return result;
		}

        /// <summary>
        /// Gets the various nodes for an XML representation of address data.
        /// </summary>
        /// <param name="data">The address data.</param>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The parent node.</param>
        private void GetXmlNodeValues(AddressData data, System.Xml.XmlDocument doc, System.Xml.XmlNode parent) {
            BusinessSegmentInfo bsInfo = data.BusinessesInfo;
            System.Xml.XmlElement result = doc.CreateElement("Occupationgroup");

            foreach (Brivelin.CyCore.Collections.StringObjectPair pair in occupationGroups) {
                // The address's group is stored by its key in occupationGroups. If no group has a
                // matching ID, the attribute is left out.
                if (((BusinessSegmentInfo)pair.Value).ID == bsInfo.ID) {
                    result.SetAttribute("intOccupationGroupID", pair.Key);
                }
            }

            string tmpResult = GetConcatenatedString(bsInfo.Names, occupations);

            System.Xml.XmlElement node1 = doc.CreateElement("lstOccupationIDs");
            node1.SetAttribute("intOccupationGroupID", tmpResult);
            System.Xml.XmlNode node1_1 = result.AppendChild(node1);

            System.Xml.XmlElement node2 = doc.CreateElement("lstCategoryIDs");
            tmpResult = GetConcatenatedString(bsInfo.Categories, categories);
            node2.SetAttribute("intOccupationGroupID", tmpResult);
            System.Xml.XmlNode node2_1 = result.AppendChild(node2);

            tmpResult = GetConcatenatedString(bsInfo.MainCategories, mainCategories);
            System.Xml.XmlElement node3 = doc.CreateElement("lstMainCategoryIDs");
            node3.SetAttribute("intOccupationGroupID", tmpResult);
            System.Xml.XmlNode node3_1 = result.AppendChild(node3);

            // Further education values are stored as plain text, not as ids, because no dictionary
            // is passed.
            string tmpResultNext = GetConcatenatedString(bsInfo.FurtherEducation, null);
            System.Xml.XmlElement node4 = doc.CreateElement("FurtherEducation");
            node4.SetAttribute("Bezeichnung", tmpResultNext);
            System.Xml.XmlNode node4_1 = result.AppendChild(node4);

            System.Xml.XmlElement node5 = doc.CreateElement("intRegionIDs");
            tmpResult = GetConcatenatedString(data.WorkingRadius, federalStates);
            node5.SetAttribute("intOccupationGroupID", tmpResult);
            System.Xml.XmlNode node5_1 = result.AppendChild(node5);

            parent.AppendChild(result);
        }

		/// <summary>
		/// Builds a semicolon-separated string from a list of values.
		/// </summary>
		/// <param name="strList">The values.</param>
		/// <param name="dic">The dictionary whose keys replace the values, or null to use the values themselves.</param>
		/// <returns>The concatenated string.</returns>
		private string GetConcatenatedString(System.Collections.Generic.List<string> strList, Brivelin.CyCore.Collections.StringObjectDictionary dic) {
			string result = string.Empty;

			foreach (string value in strList) {
				if (dic != null) {
					// Values are looked up by display name and written back as their keys. A name
					// that is not in the dictionary is dropped silently, so the list shrinks on
					// save.
					int index = dic.IndexOfValue(value);

					if (index > -1)
						result += dic[index].Key + ";";
				}
				else
					result += value + ";";
			}

			// This removes the trailing ';'. With ["a", "b"] and no dictionary the result is
			// "a;b", and an empty list gives "".
			if (result != string.Empty)
				result = result.Remove(result.Length - 1, 1);

			return result;
		}

		/// <summary>
		/// Gets the address categories.
		/// </summary>
		/// <value>The address categories.</value>
		public Brivelin.CyCore.Collections.StringObjectDictionary Categories {
			get { return categories; }
		}

		/// <summary>
		/// Gets the main categories.
		/// </summary>
		/// <value>The main categories.</value>
		public Brivelin.CyCore.Collections.StringObjectDictionary MainCategories {
			get { return mainCategories; }
		}

		/// <summary>
		/// Gets the occupation groups.
		/// </summary>
		/// <value>The occupation groups.</value>
		public Brivelin.CyCore.Collections.StringObjectDictionary OccupationGroups {
			get { return occupationGroups; }
		}

		/// <summary>
		/// Gets the federal states.
		/// </summary>
		/// <value>The federal states.</value>
		public Brivelin.CyCore.Collections.StringObjectDictionary FederalStates {
			get { return federalStates; }
		}

		/// <summary>
		/// Gets the occupations.
		/// </summary>
		/// <value>The occupations.</value>
		public Brivelin.CyCore.Collections.StringObjectDictionary Occupations {
			get { return occupations; }
		}

		/// <summary>
		/// This is the last id tried, and searches for a free key continue from it.
		/// </summary>
		private int tmpOccupationId = 0;

		/// <summary>
		/// This is shared by AddCategory and ChangeOccupationGroup as the next candidate category
		/// key.
		/// </summary>
		private int tmpCategoryId = 0;
	}
}
