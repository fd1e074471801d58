/*
 * Holds a tree of named settings in memory (a root CyConfig, nested categories and their options)
 * and reads and writes it as an XML file. The root works out its file path when it is built and
 * loads the file at once. Categories load themselves from an XPath navigator and save themselves
 * by adding elements under their parent. Each object wires its child collections' Changed events
 * to its own OnChanged, so edits are reported upward. The root also listens with
 * Categories_Changed to set the flag that lets PersistChanges write, and it backs up the previous
 * file before each write.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.XPath;

namespace Brivelin.PrilaZo.Configuration {
	public class CyConfig : CyConfigBase {
		/// <summary>
		/// FindCategory splits a path on this backslash and rejoins the rest with
		/// DefaultPathSeparator, so "App\Display\Fonts" splits into three parts.
		/// </summary>
		public static readonly char[] CategoryPathSeparators = new char[]{ '\\' };
		public static readonly string DefaultPathSeparator = @"\";
		public static readonly char EnumValueSeparator = ':';
		public static readonly char DefaultTypeSubTypeSeparator = ':';
		public static readonly char DefaultPrefixIndexSeparator = '_';

		// Element and attribute names of an option in the XML file.
		internal const string ProfileOptionLabel = "option";
		internal const string ProfileItemNameLabel = "name";
		internal const string ProfileCategoryLabel = "category";
		internal const string ProfileHiddenLabel = "hidden";
		internal const string ProfileReadOnlyLabel = "readonly";
		internal const string ProfileValueTypeLabel = "type";
		internal const string ProfileValueLabel = "value";
		
		/// <summary>
		/// Read from resources when the type is initialised; the extension is appended by the
		/// storage constructor, and the backup extension names the copy kept by each save.
		/// </summary>
		public static string DefaultSubPath = ResourceHelper.GetString("CyConfigCommon_Configuration_SubPath");
		public static string DefaultConfigName = ResourceHelper.GetString("CyConfigCommon_Configuration_Filename");
		public static string DefaultConfigExtension = ResourceHelper.GetString("CyConfigCommon_Configuration_Extension");
		public static string DefaultBackupExtension = ResourceHelper.GetString("CyConfigCommon_Configuration_BackupExtension");

		/// <summary>
		/// Initializes a new isntance of the <see cref="CyConfig"/> class using a complete filename.
		/// </summary>
		/// <param name="fileName">The complete filename of the existing configuration file to load.</param>
		/// <remarks>A complete filename is a valid path name that includes both the directory and the filename.</remarks>
		/// <exception cref="BaseArgumentException">Thrown if the file does not exist.</exception>
		public CyConfig(string fileName) {
			// The check runs before any field is set; this constructor uses the path as given and
			// appends no extension.
			if (!File.Exists(fileName)) {
				throw new BaseArgumentException("CyConfigCommon_File_NotFound", fileName);
			}
			
			this.m_Path = fileName;
			// For "C:\cfg\app.xml" this gives "app", but loading may replace it with the name
			// stored in the file.
			this.ItemName = System.IO.Path.GetFileNameWithoutExtension(this.m_Path);

			// Load our settings from disk.
			this.DoLoadConfigSettings(null);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CyConfig"/> class using a file name and a location flag.
		/// </summary>
		/// <param name="fileName">The name of the configuration file to use.</param>
		/// <param name="useConfigSubPath">A flag that indicates if the configuration sub-path is used for the storage path.</param>
		public CyConfig(string fileName, bool useConfigSubPath) : this(fileName, useConfigSubPath, false, CyConfigStorageType.LocalUserAppData) {				
		}
		/// <summary>
		/// Passing true makes the given storage type count; the two-argument overload passes false,
		/// so the LocalUserAppData value it supplies is never used.
		/// </summary>
		public CyConfig(string fileName, bool useConfigSubPath, CyConfigStorageType storageType) : this(fileName, useConfigSubPath, true, storageType) {				
		}
		/// <summary>
		/// fileName should carry no extension, because DefaultConfigExtension is appended after
		/// Combine. If no file exists yet, loading returns false, the categories stay empty and
		/// HasUnpersistedChanges stays true, so the first PersistChanges creates the file.
		/// </summary>
		protected CyConfig(string fileName, bool useConfigSubPath, bool useStorageType, CyConfigStorageType storageType) {
			string path = useStorageType ? GlobalConfig.GetLocalStoragePath(storageType, useConfigSubPath) : GlobalConfig.GetLocalStoragePath(useConfigSubPath);
			this.m_Path = System.IO.Path.Combine(path, fileName);
			this.m_Path += DefaultConfigExtension;
			this.ItemName = System.IO.Path.GetFileNameWithoutExtension(this.m_Path);

			// Load our settings from disk.
			this.DoLoadConfigSettings(null);

		}

		/// <summary>
		/// Copies only the base fields (name, category, hidden, read-only); no path is set and
		/// nothing is loaded.
		/// </summary>
		public CyConfig(CyConfigBase baseItem) : base(baseItem) {

		}

		/// <summary>
		/// The Categories setter stores the result of Clone, so this copy does not hold the same
		/// collection object as the source.
		/// </summary>
		public CyConfig(CyConfig config) : base(config) {			
			this.m_Path = config.Path;
			this.Categories = config.Categories;
		}

		private CyConfigCategoryCollection m_Categories;
		/// <summary>
		/// The collection is created lazily on first access. Both handlers are attached on create
		/// and on set: base.OnChanged re-raises changes on this object, and Categories_Changed
		/// marks the file as needing a save. The setter requires a non-null value.
		/// </summary>
		public CyConfigCategoryCollection Categories {
			get {
				if (m_Categories == null) {
					m_Categories = new CyConfigCategoryCollection();
					m_Categories.Parent = this;
					m_Categories.Changed += new CyConfigBaseEventHandler(base.OnChanged);
					m_Categories.Changed += new CyConfigBaseEventHandler(this.Categories_Changed);
				}
				return m_Categories;
			}
			set {
				m_Categories = (CyConfigCategoryCollection) value.Clone();
				m_Categories.Parent = this;
				m_Categories.Changed += new CyConfigBaseEventHandler(base.OnChanged);
				m_Categories.Changed += new CyConfigBaseEventHandler(this.Categories_Changed);
			}
		}

		private string m_Path = string.Empty;
		public string Path {
			get {
				return this.m_Path;
			}
			set {
				// This is an ordinal, case-sensitive comparison, so "C:\A" and "c:\a" count as
				// different and raise Changed.
				if (string.Compare(this.m_Path, value) == 0) {
					return;
				}
				this.m_Path = value;
				this.OnChanged(this, new CyConfigEventArgs(this, CyConfigBaseAction.Changed));
			}
		}

		/// <summary>
		/// Starts true so a configuration that was never loaded from disk is written on its first
		/// persist; a successful load or save clears it.
		/// </summary>
		private bool m_UnpersistedChanges = true;
		public bool HasUnpersistedChanges {
			get {
				return m_UnpersistedChanges;
			}
			set {
				m_UnpersistedChanges = value;
			}
		}

		private bool m_DontSave;
		/// <summary>
		/// When true, DoSaveConfigSettings skips writing but still reports success, so
		/// ChangesPersisted fires and the unpersisted flag stays set.
		/// </summary>
		public bool DontSaveUserConfig {
			get {
				return m_DontSave;
			}
			set {
				m_DontSave = value;
			}
		}

		private bool m_SuppressPersistence;
		/// <summary>
		/// When true, PersistChanges returns false at once, without saving or raising
		/// ChangesPersisted.
		/// </summary>
		public bool SuppressPersistence {
			get {
				return this.m_SuppressPersistence;
			}
			set {
				this.m_SuppressPersistence = value;
			}
		}

		/// <summary>
		/// The root answers with itself; categories look for their owning configuration by asking
		/// their parent.
		/// </summary>
		public override CyConfig Configuration {
			get {
				return this;
			}
		}

		public bool PersistChanges() {
			bool ret = false;

			if (this.m_SuppressPersistence) {
				return ret;
			}

			// The lock is on the type, so saves from every CyConfig instance in the process are
			// serialized.
			lock (typeof(CyConfig)) {
				ret = this.DoSaveConfigSettings(null);
			}

			// The event fires only after a save reports success, and it is passed null arguments.
			if (ret == true) {
				this.FireChangesPersisted(null);
			}
			return ret;
		}

		/// <summary>
		/// A leading segment equal to ItemName is dropped: with ItemName "App", "App\Display\Fonts"
		/// becomes "Display\Fonts", and plain "App" becomes an empty string. Other paths are passed
		/// on unchanged. A null argument throws on Split.
		/// </summary>
		public CyConfigCategory FindCategory(string keyOrPath) {
			string[] CategoryArray = keyOrPath.Split(CategoryPathSeparators);
			if (CategoryArray[0] == this.ItemName) {
				keyOrPath = String.Join(DefaultPathSeparator, CategoryArray, 1, CategoryArray.Length - 1);
			}
			return this.Categories.FindCategory(keyOrPath);
		}

		public string ToXml() {
			MemoryStream ms = new MemoryStream();

			// SaveConfigSettings rethrows on failure, so ToXml throws too; it changes no change
			// flags.
			this.SaveConfigSettings(ms);

			// Read back from the start as UTF-8; the reader drops the byte order mark.
			ms.Position = 0;
			string ret = new StreamReader(ms, Encoding.UTF8, true).ReadToEnd();
			ms.Close();
			return ret;
		}

		public object this[string path, string key, object defaultValue] {
			get {
				// Looks up the category by path and the option by key through the collection
				// indexers, then returns that option's Value.
				return this.Categories[path, true].Options[key, true, defaultValue].Value;
			}
		}

		public object this[string path, string key] {
			set {
				CyConfigOption opt = this.Categories[path, true].Options[key, true];
				if (opt != null) {
					// On object operands != compares references, so a boxed value equal in content
					// but held in a different object is still assigned.
					if (opt.Value != value) {
						opt.Value = value;
					}					
				}
			}
		}

		public void TraceCategories() {
			this.LogItemTree(this.Categories);
		}

		/// <summary>
		/// Depth-first: each collection's FullPath is traced before those of its categories' child
		/// collections; options are not traced.
		/// </summary>
		internal void LogItemTree(CyConfigCategoryCollection coll) {
			Trace.WriteLine(coll.FullPath);
			
			foreach(CyConfigCategory category in coll) {
				this.LogItemTree(category.Categories);
			}
		}

		/// <summary>
		/// This event is fired every time the configuration is saved to disk.
		/// </summary>
		public event EventHandler ChangesPersisted;
		protected virtual void FireChangesPersisted(EventArgs e) {
			// The null check skips the call when nothing is subscribed.
			if (ChangesPersisted != null) {
				ChangesPersisted(this, e);
			}
		}

		/// <summary>
		/// Loads our config file from disk.
		/// </summary>
		/// <returns>True if the configuration was able to be loaded, false otherwise.</returns>
		private bool DoLoadConfigSettings(IO.FileEncryptionHandler encryptionHandler) {
			if (!File.Exists(this.Path)) {
				return false;
			}

			Stream strm = null;			
			try {

				// Read in our configuration file.
				strm = (encryptionHandler != null ? encryptionHandler.CreateDecryptorStream(this.Path) : new System.IO.FileStream(this.Path, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None));
				LoadConfigSettings(strm);
				
				this.HasUnpersistedChanges = false;

				return true;
			}
			catch(Exception ex) {
				Logging.Log(this, "CyConfig_Load_Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
			finally {
				if (strm != null) {
					strm.Close();
				}
			}

			return false;
		}
		
		/// <summary>
		/// Saves our settings to disk.
		/// </summary>
		/// <returns>True if the configuration could be saved, false otherwise. (If we have no changes,
		/// we still return true indicating success.)</returns>
		private bool DoSaveConfigSettings(IO.FileEncryptionHandler encryptionHandler) {

			Stream strm = null;
			try {

				// If we've made changes to the configuration, save it to disk,
				// otherwise, we won't do anything.
				if (this.HasUnpersistedChanges) {
					if (this.m_DontSave == false) {
						if (File.Exists(this.Path)) {
							// Generate our backup filename.
							string backupPath = System.IO.Path.ChangeExtension(this.Path, CyConfig.DefaultBackupExtension);

							// Delete any existing backups.
							File.Delete(backupPath);

							// Backup our original file.
							File.Move(this.Path, backupPath);
						}
						else {
							// Check to make sure our directory exists.
							string directory = System.IO.Path.GetDirectoryName(this.Path);
						
							// Only reached when the file is absent, so a first save into a new
							// storage directory creates that directory.
							if (!Directory.Exists(directory)) {
								Directory.CreateDirectory(directory);
							}
						}

						// Accept our changes.
						this.AcceptChanges();

						// Save our configuration file.
						strm = (encryptionHandler != null ? encryptionHandler.CreateEncryptorStream(this.Path) : new System.IO.FileStream(this.Path, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None));
						SaveConfigSettings(strm);
						
						this.HasUnpersistedChanges = false;
					}
				}

				// Also returned when there was nothing to save or saving is switched off.
				return true;
			}
			catch(Exception ex) {
				Logging.Log(this, "CyConfig_Save_Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
			finally {
				if (strm != null) {
					strm.Close();
				}
			}

			return false;
		}
				
		/// <summary>
		/// Expects the layout SaveConfigSettings writes: a declaration, then a cyconfig element,
		/// then a configuration element.
		/// </summary>
		private void LoadConfigSettings(Stream strm) {
			try {
				XmlDocument doc = new XmlDocument();
				// With no resolver, external DTDs and entities named in the file are not fetched.
				doc.XmlResolver = null;
				doc.Load(strm);

				XPathNavigator nav = doc.CreateNavigator();
				// From the document root the navigator moves to the declaration, then to its next
				// sibling cyconfig, then into its first child, where configuration is expected.
				bool loadedStream = nav.MoveToFirstChild();
				bool loadSuccess = nav.MoveToNext();
				if (nav.MoveToFirstChild()) {
					// The element name is compared ignoring case; whatever its own name, the first
					// attribute is taken as the item name.
					if (string.Compare(nav.Name, "configuration", true) == 0 && nav.HasAttributes) {
						// Load the root attributes.
						XPathNavigator node = nav.Clone();
						if (node.MoveToFirstAttribute()) {
							this.ItemName = node.Value;
							while(node.MoveToNextAttribute()) {
								switch(node.Name) {
									case "category": 
										this.Category = node.Value;
										break;
									case "hidden":
										this.Hidden = XmlConvert.ToBoolean(node.Value);
										break;
								}
							}
						}
					}
				}

				// The navigator is still on the configuration element, so categories load from its
				// children; any failure is logged and not rethrown.
				this.Categories.Load(nav);
			}
			catch(Exception ex) {
				Logging.Log(this, "CyConfig_LoadConvert_Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}

		/// <summary>
		/// Writes &lt;cyconfig&gt;&lt;configuration name="..."&gt; with hidden="true" added only
		/// when set. Under it come the categories and, through them, their options.
		/// </summary>
		private void SaveConfigSettings(Stream strm) {

			try {
				XmlDocument doc = new XmlDocument();

				XmlElement root = doc.CreateElement("cyconfig");
				doc.AppendChild(root);

				// Create our declaration for our XML document.
				XmlDeclaration declaration = doc.CreateXmlDeclaration("1.0", Encoding.UTF8.HeaderName, null);
				// The declaration is inserted before the root element so it is the first node, as
				// LoadConfigSettings expects.
				XmlNode newRoot = doc.InsertBefore(declaration, root);			

				// Create our root configuration node.
				XmlElement configRoot = doc.CreateElement("configuration");
				configRoot.SetAttribute("name", this.ItemName);
				if (this.Hidden == true) {
					configRoot.SetAttribute("hidden", XmlConvert.ToString(this.Hidden));
				}
				XmlNode node = root.AppendChild(configRoot);
					
				this.Categories.Save(doc, configRoot);

				// Write our final XML document.
				doc.Save(strm);
			
			}
			catch(Exception ex) {
				Logging.Log(this, "CyConfig_SaveConvert_Exception", ex.ToString(), LoggingType.ExceptionCaught);
				// Rethrown so DoSaveConfigSettings returns false and ToXml propagates the error.
				throw;
			}

		}

		#region Clone, Dirty, etc.

		/// <summary>
		/// Reads the field rather than the property, so checking for changes never creates the
		/// categories collection. The setter touches only this object's own flag.
		/// </summary>
		public override bool HasChanges {
			get {
				bool itemHasChanges = false;
				
				if (this.m_Categories != null) {
					itemHasChanges = this.m_Categories.HasChanges;
				}
				return base.HasChanges || itemHasChanges;				
			}
			set {
				base.HasChanges = value;
			}
		}
		
		/// <summary>
		/// Children are cleared first, then this object's own flag.
		/// </summary>
		public override void AcceptChanges() {
			if (this.m_Categories != null) {
				this.m_Categories.AcceptChanges();
			}
			
			base.AcceptChanges();
		}

		/// <summary>
		/// base.Clone copies name, category, hidden and read-only. ResetChanged, Path and the flag
		/// copy then run on the new object. The Categories setter wires the cloned collection to
		/// the new configuration, not to this one.
		/// </summary>
		public override object Clone() {
			CyConfig config = null;
			CyConfigBase baseItem = (CyConfigBase) base.Clone();
			if (baseItem != null) {
				config = new CyConfig(baseItem);
				config.ResetChanged();
				config.Path = this.Path;
				// Copied after Path is set so the clone reports the same pending-save state as the
				// source.
				config.HasUnpersistedChanges = this.HasUnpersistedChanges;
				config.Categories = (CyConfigCategoryCollection) this.Categories.Clone();
			}
			
			return config;
		}

		/// <summary>
		/// Any change reported by the categories collection means the file on disk is out of date.
		/// </summary>
		private void Categories_Changed(object sender, CyConfigBaseEventArgs e) {
			this.m_UnpersistedChanges = true;
		}

		#endregion

	}

	/// <summary>
	/// Shared base for the root, categories and options. Each setter raises Changed only when the
	/// value really differs.
	/// </summary>
	public class CyConfigBase : System.ICloneable, ICyConfigBaseServices {

		public CyConfigBase() {
		}

		public CyConfigBase(string itemName) : this() {
			this.m_itemName = itemName;
		}

		public CyConfigBase(string itemName, string category) : this(itemName) {
			this.m_Category = category;
		}

		/// <summary>
		/// The chained constructors set fields directly, so no Changed events fire; HasChanges and
		/// subscribers are not copied.
		/// </summary>
		public CyConfigBase(CyConfigBase item) : this(item.ItemName, item.Category) {
			this.m_Hidden = item.Hidden;
			this.m_ReadOnly = item.ReadOnly;
		}
		
		private string m_itemName = string.Empty;
		public string ItemName {
			get {
				return this.m_itemName;
			}
			set {
				// String == compares values, so assigning an equal string raises nothing.
				if (this.m_itemName == value) {
					return;
				}
				this.m_itemName = value;							
				this.OnChanged(this, new CyConfigBaseEventArgs(this, CyConfigBaseAction.Changed));
			}
		}

		private string m_Category = string.Empty;
		public virtual string Category {
			get {
				return this.m_Category;
			}
			set {
				if (this.m_Category == value) {
					return;
				}
				this.m_Category = value;				
				this.OnChanged(this, new CyConfigBaseEventArgs(this, CyConfigBaseAction.Changed));
			}
		}
		  
		private bool m_Hidden;
		public virtual bool Hidden {
			get {
				return this.m_Hidden;
			}
			set {
				if (this.m_Hidden == value) {
					return;
				}
				this.m_Hidden = value;
				this.OnChanged(this, new CyConfigBaseEventArgs(this, CyConfigBaseAction.Changed));
			}
		}

		private bool m_ReadOnly;
		public virtual bool ReadOnly {
			get {
				return this.m_ReadOnly;
			}
			set {
				if (this.m_ReadOnly == value) {
					return;
				}
				this.m_ReadOnly = value;
				this.OnChanged(this, new CyConfigBaseEventArgs(this, CyConfigBaseAction.Changed));
			}
		}

		public virtual string FullPath {
			get {
				return this.m_itemName;
			}
		}

		/// <summary>
		/// A detached item belongs to no configuration, so this returns null.
		/// </summary>
		public virtual CyConfig Configuration {
			get {
				return null;
			}
		}

		/// <summary>
		/// Matches exact runtime types only, so a subclass not listed here yields
		/// CyConfigBaseType.Null.
		/// </summary>
		public CyConfigBaseType GetElementType() {
			if (this.GetType() != null) {
				if (this.GetType() == typeof(CyConfigBase)) {
					return CyConfigBaseType.CyConfigBase;
				}
				else if (this.GetType() == typeof(CyConfigOption)) {
					return CyConfigBaseType.CyConfigOption;
				}
				else if (this.GetType() == typeof(CyConfigCategory)) {
					return CyConfigBaseType.CyConfigCategory;
				}
				else if (this.GetType() == typeof(CyConfig)) {
					return CyConfigBaseType.CyConfig;
				}					
			}
			return CyConfigBaseType.Null;
		}

		public virtual object Clone() {
			return new CyConfigBase(this);
		}

		public event CyConfigBaseEventHandler Changed;
		
		private bool m_HasChanges;
		public virtual bool HasChanges {
			get {
				return this.m_HasChanges;
			}
			set {
				this.m_HasChanges = value;
			}
		}

		public virtual void AcceptChanges() {
			this.HasChanges = false;
		}

		/// <summary>
		/// Sets the item's own flag only when the changed item has the same FullPath, ignoring
		/// case. A configuration "App" gets a change from "App\Display", forwards it and leaves its
		/// own flag clear. The original sender and arguments are passed on, so listeners higher up
		/// see the item that changed. Errors from handlers, or a null e.Item, are logged and
		/// swallowed.
		/// </summary>
		public virtual void OnChanged(object sender, CyConfigBaseEventArgs e) {
			try {				
				if (string.Compare(this.FullPath, e.Item.FullPath, true) == 0) {
					this.m_HasChanges = true;
				}
				if (Changed != null) {
					Changed(sender, e);
				}                
			}
			catch(Exception ex) {
				Logging.Log(this, "CyConfigCommon_Changed_Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}

		/// <summary>
		/// Removes every subscriber from Changed, detaching this item from whatever was listening.
		/// </summary>
		public virtual void ResetChanged() {
			lock(this) {
				if (this.Changed != null) {
					Delegate[] del = this.Changed.GetInvocationList();
					if (del != null ) {
						foreach(CyConfigBaseEventHandler handler in del) {
							this.Changed -= handler;
						}
					}
				}
			}
		}

	}

	public class CyConfigBaseEventArgs : EventArgs {

		public CyConfigBaseEventArgs(CyConfigBase item, CyConfigBaseAction action) {
			this.m_Item = item;
			this.m_ChangeType = action;
		}
		
		/// <summary>
		/// A shared placeholder carrying a fresh, unnamed item and CyConfigBaseAction.None.
		/// </summary>
		public static readonly CyConfigBaseEventArgs Empty = new CyConfigBaseEventArgs(new CyConfigBase(), CyConfigBaseAction.None);
		
		private CyConfigBase m_Item;
		public CyConfigBase Item {
			get {					
				return this.m_Item;
			}
			set {
				this.m_Item = value;
			}
		}

		private CyConfigBaseAction m_ChangeType;
		public CyConfigBaseAction Action {
			get {
				return this.m_ChangeType;
			}
			set {
				this.m_ChangeType = value;
			}
		}

	}

	/// <summary>
	/// A named node holding options and sub-categories; it answers to its parent collection.
	/// </summary>
	public class CyConfigCategory : CyConfigBase {

		public CyConfigCategory() {			
		}

		public CyConfigCategory(string itemName) : base(itemName) {			
		}

		public CyConfigCategory(string itemName, string category) : base(itemName, category) {			
		}

		public CyConfigCategory(CyConfigBase item) : base(item) {
		}

		/// <summary>
		/// Options and Categories go through setters that store clones; the parent collection
		/// reference itself is shared.
		/// </summary>
		public CyConfigCategory(CyConfigCategory category) : base(category) {
			this.Options = category.Options;
			this.Categories = category.Categories;
			this.m_Parent = category.Parent;
		}

		private CyConfigOptionCollection m_Options;
		/// <summary>
		/// Created lazily and wired to this category's OnChanged, so option changes are re-raised
		/// from here.
		/// </summary>
		public CyConfigOptionCollection Options {
			get {
				if (this.m_Options == null) {
					this.m_Options = new CyConfigOptionCollection();
					this.m_Options.Parent = this;
					this.m_Options.Changed += new CyConfigBaseEventHandler(base.OnChanged);				
				}
				return this.m_Options;
			}
			set {
				this.m_Options = (CyConfigOptionCollection) value.Clone();
				this.m_Options.Parent = this;
				this.m_Options.Changed += new CyConfigBaseEventHandler(base.OnChanged);				
			}
		}

		private CyConfigCategoryCollection m_Categories;
		public CyConfigCategoryCollection Categories {
			get {
				if (this.m_Categories == null) {
					this.m_Categories = new CyConfigCategoryCollection();
					this.m_Categories.Parent = this;
					this.m_Categories.Changed += new CyConfigBaseEventHandler(base.OnChanged);
				}
				return this.m_Categories;
			}
			set {
				this.m_Categories = (CyConfigCategoryCollection) value.Clone();
				this.m_Categories.Parent = this;
				this.m_Categories.Changed += new CyConfigBaseEventHandler(base.OnChanged);
			}
		}

		private CyConfigCategoryCollection m_Parent;
		public CyConfigCategoryCollection Parent {
			get {
				return this.m_Parent;
			}
			set {
				this.m_Parent = value;
			}
		}

		/// <summary>
		/// Joins the parent's path with this name: parent "App" and name "Display" give
		/// "App\Display". With no parent, or a null parent path, only the name is returned.
		/// </summary>
		public override string FullPath {

			get {
				if (this.m_Parent == null) {
					return base.FullPath;
				}

				string parentPath = this.m_Parent.FullPath;
				if (parentPath == null) {
					return base.FullPath;
				}

				return parentPath + CyConfig.DefaultPathSeparator + base.FullPath;
			}
		}

		public override CyConfig Configuration {
			get {
				if (this.m_Parent != null) {
					return this.m_Parent.Configuration;
				}
				
				return base.Configuration;
			}
		}

		/// <summary>
		/// A null or empty subPath reads from this category itself; otherwise the sub-category is
		/// looked up by path.
		/// </summary>
		public object this[string subPath, string key, object defaultValue] {
			get {
				CyConfigCategory catalog = this;
				if (subPath != null ) {
					if (subPath.Length > 0) {
						catalog = this.Categories[subPath, true];
					}
				}
				return catalog.Options[key, true, defaultValue].Value;
			}
		}

		/// <summary>
		/// Resolves the category the same way as the getter and assigns only when the stored
		/// reference differs.
		/// </summary>
		public object this[string subPath, string key] {
			set {
				CyConfigCategory category = this;
				if (subPath != null ) {
					if (subPath.Length > 0) {
						category = this.Categories[subPath, true];
					}
				}

				CyConfigOption opt = category.Options[key, true];

				if (opt != null) {
					if (opt.Value != value) {
						opt.Value = value;
					}					
				}
			}
		}

		/// <summary>
		/// Passes true to the options indexer, unlike ReadEntry, and assigns only when the
		/// reference differs.
		/// </summary>
		public void WriteEntry(string key, object value) {
			CyConfigOption opt = this.Options[key, true];
			if (opt != null) {
				if (opt.Value != value) {
					opt.Value = value;
				}
			}
		}

		/// <summary>
		/// The ReadEntry overloads pass false and overwrite the caller's variable only when the
		/// stored value has exactly that runtime type. A stored int 5 read with a ref double leaves
		/// the double as it was, so the incoming value acts as the default.
		/// </summary>
		public void ReadEntry(string key, ref bool value) {
			CyConfigOption opt = this.Options[key, false];
			if (opt != null) {
				if (opt.Value != null) {
					if (opt.Value.GetType() == typeof(bool)) {
						value = (bool) opt.Value;
					}
				}
			}
		}

		public void ReadEntry(string key, ref int value) {
			CyConfigOption opt = this.Options[key, false];
			if (opt != null) {
				if (opt.Value != null) {
					if (opt.Value.GetType() == typeof(int)) {
						value = (int) opt.Value;
					}
				}
			}
		}

		public void ReadEntry(string key, ref double value) {
			CyConfigOption opt = this.Options[key, false];
			if (opt != null) {
				if (opt.Value != null) {
					if (opt.Value.GetType() == typeof(double)) {
						value = (double) opt.Value;
					}
				}
			}
		}

		public void ReadEntry(string key, ref string value) {
			CyConfigOption opt = this.Options[key, false];
			if (opt != null) {
				if (opt.Value != null) {
					if (opt.Value.GetType() == typeof(string)) {						
						value = (string) opt.Value;
					}
				}
			}
		}

		/// <summary>
		/// Exact type match: a value of a derived type does not match and gives null, as a missing
		/// key does.
		/// </summary>
		public object ReadEntry(string key, Type type) {
			CyConfigOption opt = this.Options[key, false];
			if (opt != null) {
				if (opt.Value != null) {
					if (opt.Value.GetType() == type) {						
						return opt.Value;
					}
				}
			}

			return null;
		}
		
		/// <summary>
		/// Unlike CyConfig.FindCategory, this strips no leading name from the path.
		/// </summary>
		public CyConfigCategory FindCategory(string keyOrPath) {
			return this.Categories.FindCategory(keyOrPath);
		}

		/// <summary>
		/// A detached category has no parent collection, so this does nothing.
		/// </summary>
		public void Remove() {
			if (this.m_Parent != null) {
				this.m_Parent.Remove(this);
			}
		}
		
		/// <summary>
		/// The cast unboxes, which needs the exact type: a stored int read as TValue long throws
		/// InvalidCastException. The error is logged and defaultValue returned; a missing option or
		/// null value also gives defaultValue.
		/// </summary>
		public TValue GetValue<TValue>(string name, TValue defaultValue) {
			try {
				CyConfigOption cat = this.Options[name];
				if (cat != null) {
					if (cat.Value != null) {
						return (TValue)cat.Value;
					}
				}
			}
			catch (Exception ex) {
				Logging.Log(this, "CyConfigCommon_GetValue_Exception", ex, LoggingType.ExceptionCaught);
			}
			return defaultValue;
		}
		/// <summary>
		/// Assigns even when the value is unchanged, unlike WriteEntry; exceptions are logged, not
		/// thrown.
		/// </summary>
		public void SetValue(string name, object setValue) {
			try {
				CyConfigOption cat = this.Options[name, true];
				if (cat != null) { cat.Value = setValue; }
			} 
			catch (Exception ex) {
				Logging.Log(this, "CyConfigCommon_SetValue_Exception", ex, LoggingType.ExceptionCaught);
			}
		}

		/// <summary>
		/// Each navigator is cloned so moving through attributes and children leaves nav, and the
		/// clone cNode, on this element for the sub-category load. The first attribute becomes
		/// ItemName whatever its name. A bad hidden value throws into the outer catch, which skips
		/// the options and sub-categories.
		/// </summary>
		internal void Load(XPathNavigator nav) {

			CyConfigOption opt;

			try {
				// Load all of our attributes
				XPathNavigator cNode = nav.Clone();   
				if (cNode.HasAttributes) {
					XPathNavigator cnav = cNode.Clone();
					if (cnav.MoveToFirstAttribute()) {
						this.ItemName = cnav.Value;
						while(cnav.MoveToNextAttribute()) {
							switch(cnav.Name) {
								case "category": 
									this.Category = cnav.Value;
									break;
								case "hidden":
									this.Hidden = XmlConvert.ToBoolean(cnav.Value);
									break;
							}
						}
					}
				}

				// Load all of our options.
				XPathNavigator cChild = nav.Clone();				
				if (cChild.HasChildren ) {
					if (cChild.MoveToFirstChild()) {
						// Each child is offered to ReadOption; accepted options get this
						// category's name, which was read just above. The inner catch stops
						// loading options but lets sub-categories still load.
						try {
							opt = new CyConfigOption();
							if (opt.ReadOption(cChild)) {
								opt.Category = this.ItemName;
								this.Options.Add(opt);
							}
							while(cChild.MoveToNext()) {
								opt = new CyConfigOption();
								if (opt.ReadOption(cChild)) {
									opt.Category = this.ItemName;
									int index = this.Options.Add(opt);
								}
							}
						}
						catch(Exception ex) {
							Logging.Log(this, "CyConfigCommon_Config_Load_Exception", ex.ToString(), LoggingType.ExceptionCaught);
						}
					}
				}

				// Load all of our sub-categories.				
				if (nav.HasChildren) {
					this.Categories.Load(cNode);
				}
			}
			catch(Exception ex) {
				Logging.Log(this, "CyConfigCommon_Config_Load_Exception", ex.ToString(), LoggingType.ExceptionCaught);				
			}
		}

		/// <summary>
		/// Appends &lt;category name="..."&gt; with hidden="true" only when set, then its options,
		/// then sub-categories recursively. Errors are logged and not rethrown, so the rest of the
		/// document is still saved.
		/// </summary>
		internal void Save(System.Xml.XmlDocument doc, System.Xml.XmlElement parent) {
			try {
				XmlElement catRoot = doc.CreateElement("category");
				catRoot.SetAttribute("name", this.ItemName);
				if (this.Hidden == true) {
					catRoot.SetAttribute("hidden", XmlConvert.ToString(this.Hidden));
				}
				XmlNode catNode = parent.AppendChild(catRoot);
				this.Options.WriteToXml(doc, catRoot);
				this.Categories.Save(doc, catRoot);
			} 
			catch(Exception ex) {
				Logging.Log(this, "CyConfigCommon_Config_SaveCategory_Exception", ex.ToString(), LoggingType.ExceptionCaught);
			}
		}
		
		#region Changes and Clone

		/// <summary>
		/// True if this category, its sub-categories or its options changed. Fields are read
		/// directly so no collections are created.
		/// </summary>
		public override bool HasChanges {
			get {
				bool collHasChanges = false;
				bool optHasChanges = false;
				if (this.m_Categories != null) {
					collHasChanges = this.m_Categories.HasChanges;
				}
				if (this.m_Options != null) {
					optHasChanges = this.m_Options.HasChanges;
				}
				return base.HasChanges || collHasChanges || optHasChanges ;				
			}
			set {
				base.HasChanges = value;
			}
		}
		
		/// <summary>
		/// Options, then sub-categories, then this category's own flag.
		/// </summary>
		public override void AcceptChanges() {
			if (this.m_Options != null) {
				this.m_Options.AcceptChanges();
			}
			if (this.m_Categories != null) {
				this.m_Categories.AcceptChanges();
			}
			
			base.AcceptChanges();
		}

		/// <summary>
		/// The clone has no parent and starts with no subscribers. Its child collections are cloned
		/// only if they already exist, and the setters wire them to the new category.
		/// </summary>
		public CyConfigCategory Clone() {
			CyConfigCategory cat = null;
			CyConfigBase item = (CyConfigBase ) base.Clone();
			if (item != null) {
				cat = new CyConfigCategory(item);
				cat.ResetChanged();
				if (this.m_Options != null) {
					cat.Options = (CyConfigOptionCollection) this.m_Options.Clone();
				}
				if (this.m_Categories != null) {
					cat.Categories = (CyConfigCategoryCollection) this.m_Categories.Clone();
				}
			}
			return cat;
		}
		#endregion
	}
}
