/*
 * A list of configuration options under one category, where ItemName acts as the unique key.
 * Adding an option sets its Parent and subscribes to its Changed event. Option changes and the
 * collection's own adds and removals all pass through OnChanged, which sets a local flag and
 * re-raises Changed to outside subscribers. HasChanges merges that flag with each option's own
 * flag, and AcceptChanges clears both. FullPath and Configuration are answered by the parent
 * category.
 */
namespace Brivelin.PrilaZo.Configuration {
    using System;
    using System.Collections;
    using System.Xml;
    
    
    public class CyConfigOptionCollection : CollectionBase, ICloneable, ICyConfigBaseServices {
        
        private CyConfigCategory _parent;
        
        private bool _hasChanges;
        
        public CyConfigOptionCollection() {
        }
        
        /// <summary>
        /// Duplicates are detected by ItemName through Contains, not by reference. The option is
        /// wired up before it is stored, and Added is raised afterwards, so listeners already see
        /// it in the list.
        /// </summary>
        public int Add(CyConfigOption option) {
            if (this.Contains(option)) {
                throw new BaseArgumentException(Resource.ConfLib_exItemNameExists + option.ItemName + Resource.ConfLib_exChooseDifName + option.ItemName, Resource.ConfLib_exTitle);
            }
            option.Parent = this;
            option.Changed += new CyConfigBaseEventHandler(this.OnChanged);
            int result = this.InnerList.Add(option);
            this.OnChanged(this, new CyConfigOptionEventArgs(option, CyConfigBaseAction.Added));
            return result;
        }
        
        /// <summary>
        /// A failure on one option, such as a duplicate name, is logged and skipped, and the
        /// remaining options are still added. Only a null array throws.
        /// </summary>
        public void Add(CyConfigOption[] options) {
            if ((options == null)) {
                throw new BaseArgumentNullException(Resource.ConfLib_exargumentNull_options);
            }
            foreach (CyConfigOption option in options) {
                try {
                    this.Add(option);
                }
                catch (Exception ex) {
                    Logging.Log(this, Resource.ConfLib_logAdd, ex.ToString(), LoggingType.ExceptionCaught);
                }
            }
        }
        
        /// <summary>
        /// Matching is by ItemName, so the instance actually stored under that name is looked up
        /// first. That stored instance is the one unsubscribed and removed, even if the argument is
        /// a different object.
        /// </summary>
        public void Remove(CyConfigOption option) {
            if (this.Contains(option)) {
                option = this[option.ItemName];
                option.Changed -= new CyConfigBaseEventHandler(this.OnChanged);
                this.InnerList.Remove(option);
                this.OnChanged(this, new CyConfigOptionEventArgs(option, CyConfigBaseAction.Removed));
            }
        }
        
        public bool Contains(CyConfigOption option) {
            foreach (CyConfigOption opt in InnerList) {
                if (opt.ItemName == option.ItemName) {
                    return true;
                }
            }
            return false;
        }
        
        /// <summary>
        /// The first option that throws stops the loop. Options already written stay in the XML,
        /// and the error is logged rather than thrown.
        /// </summary>
        public void WriteToXml(XmlDocument doc, XmlElement parent) {
            try {
                foreach (CyConfigOption opt in this.InnerList) {
                    opt.WriteOption(doc, parent);
                }
            }
            catch (Exception ex) {
                Logging.Log(this, Resource.ConfLib_logCopyFrom, ex.ToString(), LoggingType.ExceptionCaught);
            }
        }
        
        public CyConfigOption this[int index] {
            get {
                return this.InnerList[index] as CyConfigOption;
            }
            set {
                // Replaces the slot, unhooking the old option and attaching the new one.
                CyConfigOption old = this.InnerList[index] as CyConfigOption;
                // A name clash is allowed only when the existing holder is the very option in this
                // slot, so reassigning an option to its own index works.
                CyConfigOption existing = this[value.ItemName];
                if (existing != null && !object.ReferenceEquals(existing, old)) {
                    throw new BaseArgumentException(Resource.ConfLib_exItemNameExists + value.ItemName + Resource.ConfLib_exChooseDifName + value.ItemName, Resource.ConfLib_exTitle);
                }
                if (old != null) {
                    old.Changed -= new CyConfigBaseEventHandler(this.OnChanged);
                }
                value.Parent = this;
                value.Changed += new CyConfigBaseEventHandler(this.OnChanged);
                this.InnerList[index] = value;
                // Removed for the old option is raised before Added for the new one.
                if (old != null) {
                    this.OnChanged(this, new CyConfigOptionEventArgs(old, CyConfigBaseAction.Removed));
                }
                this.OnChanged(this, new CyConfigOptionEventArgs(value, CyConfigBaseAction.Added));
            }
        }
        
        public CyConfigOption this[string itemName] {
            get {
                foreach (CyConfigOption opt in this.InnerList) {
                    if (opt.ItemName == itemName) {
                        return opt;
                    }
                }
                return null;
            }
        }
        
        /// <summary>
        /// Creating a missing option requires Parent to be set, since the category's ItemName is
        /// passed to the new option. Without createIfNotFound, a missing name yields null.
        /// </summary>
        public CyConfigOption this[string itemName, bool createIfNotFound] {
            get {
                CyConfigOption opt = this[itemName];
                if ((opt == null)) {
                    if (createIfNotFound) {
                        opt = new CyConfigOption(itemName, null, this.Parent.ItemName);
                        int index = this.Add(opt);
                        opt = this[itemName];
                    }
                }
                return opt;
            }
        }
        
        /// <summary>
        /// Same as the two-argument indexer, but a newly created option starts with defaultValue.
        /// An existing option is returned unchanged, even if its value differs from defaultValue.
        /// </summary>
        public CyConfigOption this[string itemName, bool createIfNotFound, object defaultValue] {
            get {
                CyConfigOption opt = this[itemName];
                if ((opt == null)) {
                    if (createIfNotFound) {
                        opt = new CyConfigOption(itemName, defaultValue, this.Parent.ItemName);
                        this.Add(opt);
                        opt = this[itemName];
                    }
                }
                return opt;
            }
        }
        
        public CyConfigCategory Parent {
            get {
                return this._parent;
            }
            set {
                this._parent = value;
            }
        }
        
        public string FullPath {
            get {
                if ((this._parent != null)) {
                    return this._parent.FullPath;
                }
                return null;
            }
        }
        
        public CyConfig Configuration {
            get {
                if ((this._parent != null)) {
                    return this._parent.Configuration;
                }
                return null;
            }
        }
        
        /// <summary>
        /// Each option is cloned, and each Add raises OnChanged, so a clone of a non-empty
        /// collection starts with HasChanges true. It has no Changed subscribers, and its Parent is
        /// left null.
        /// </summary>
        public object Clone() {
            CyConfigOptionCollection clonedCollection = new CyConfigOptionCollection();
            clonedCollection.ResetChanged();
            foreach (CyConfigOption item in this.InnerList) {
                CyConfigOption newItem = ((CyConfigOption)(item.Clone()));
                newItem.Parent = clonedCollection;
                int index = clonedCollection.Add(newItem);
            }
            return clonedCollection;
        }
        
        public event CyConfigBaseEventHandler Changed;

        /// <summary>
        /// The setter affects only the collection's own flag. Assigning false does not clear flags
        /// on the options; AcceptChanges does.
        /// </summary>
        public bool HasChanges {
            get {
                bool optionsChanged = false;
                foreach (CyConfigOption option in this.InnerList) {
                    if (option.HasChanges) {
                        optionsChanged = true;
                    }
                }
                return (this._hasChanges || optionsChanged);
            }
            set {
                this._hasChanges = value;
            }
        }
        
        public void AcceptChanges() {
            foreach (CyConfigOption option in this.InnerList) {
                option.AcceptChanges();
            }
            this._hasChanges = false;
        }
        
        /// <summary>
        /// Passes the original sender through, so a change inside an option reaches outer
        /// subscribers with that option as sender. Exceptions from handlers are logged and
        /// swallowed.
        /// </summary>
        public void OnChanged(object sender, CyConfigBaseEventArgs e) {
            try {
                this._hasChanges = true;
                if ((this.Changed != null)) {
                    this.Changed.Invoke(sender, e);
                }
            }
            catch (Exception ex) {
                Logging.Log(this, Resource.ConfLib_logOnChanged, ex.ToString(), LoggingType.ExceptionCaught);
            }
        }
        
        /// <summary>
        /// Removes every subscriber from Changed one delegate at a time, holding a lock on the
        /// collection while it does so.
        /// </summary>
        public void ResetChanged() {
            lock (this) {
                if ((this.Changed != null)) {
                    System.Delegate[] delegateList = this.Changed.GetInvocationList();
                    if ((delegateList != null)) {
                        foreach (System.Delegate d in delegateList) {
                            this.Changed -= ((CyConfigBaseEventHandler)(d));
                        }
                    }
                }
            }
        }
    }
}
