/*
 * Holds the sub-categories of a configuration node, keeps their names unique and relays each
 * child's Changed event upward while marking itself changed. Add hooks a child's Changed to
 * OnChanged and raises Added; Remove unhooks it and raises Removed. The path indexer walks down
 * through each category's own Categories collection and can create missing steps through Add. Load
 * replaces same-named categories read from XML, Save writes them in list order, and HasChanges
 * combines the collection's own flag with every child's.
 */
namespace Brivelin.PrilaZo.Configuration {
    using System;
    using System.Collections;
    using System.Xml;
    using System.Xml.XPath;
    
    
    /// <summary>
    /// Keeps the sub-categories of a configuration or category, unique by ItemName, and forwards
    /// their Changed events. Paths use CyConfig.CategoryPathSeparators ("Display\Colors").
    /// </summary>
    public class CyConfigCategoryCollection : CollectionBase, ICloneable, ICyConfigBaseServices {
        
        /// <summary>
        /// Null until an owner sets Parent; FullPath and Configuration then return null.
        /// </summary>
        private CyConfigBase _parent;
        
        /// <summary>
        /// Set by OnChanged and cleared by AcceptChanges; the children's changes are not stored
        /// here but checked live in HasChanges.
        /// </summary>
        private bool _hasChanges;
        
        public CyConfigCategoryCollection() {
        }
        
        public int Add(CyConfigCategory category) {
            // A duplicate name throws before anything is changed, so names stay unique under the
            // ordinal match of the name indexer.
            if (this[category.ItemName] != null) {
                throw new BaseArgumentException(Resource.ConfLib_exItemNameExists + category.ItemName + Resource.ConfLib_exChooseDifName + category.ItemName, Resource.ConfLib_exTitle);
            }
            category.Parent = this;
            // Hooked before the Added event, so every later change of the child also passes
            // through OnChanged.
            category.Changed += new CyConfigBaseEventHandler(this.OnChanged);
            int result = this.InnerList.Add(category);
            this.OnChanged(this, new CyConfigCategoryEventArgs(category, CyConfigBaseAction.Added));
            return result;
        }
        
        public void Remove(CyConfigCategory category) {
            // Removing a category that is not in the list does nothing and raises no event.
            if (this.InnerList.Contains(category)) {
                // A new delegate over the same method and target compares equal, so this detaches
                // the handler Add attached.
                category.Changed -= new CyConfigBaseEventHandler(this.OnChanged);
                this.InnerList.Remove(category);
                this.OnChanged(this, new CyConfigCategoryEventArgs(category, CyConfigBaseAction.Removed));
            }
        }
        
        public CyConfigCategory this[int index] {
            get {
                return this.InnerList[index] as CyConfigCategory;
            }
        }
        
        /// <summary>
        /// Finds a direct child by name (ordinal comparison); null when there is none.
        /// </summary>
        public CyConfigCategory this[string itemName] {
            get {
                foreach (CyConfigCategory cat in this.InnerList) {
                    if (cat.ItemName == itemName) {
                        return cat;
                    }
                }
                return null;
            }
        }
        
        /// <summary>
        /// Walks a path of category names below this collection; with createIfNotFound every
        /// missing step is created, otherwise a missing step gives null.
        /// </summary>
        public CyConfigCategory this[string path, bool createIfNotFound] {
            get {
                // "Display\Colors" gives ["Display", "Colors"]; empty parts from leading, trailing
                // or doubled separators are dropped, so a path of only separators returns null.
                string[] names = path.Split(CyConfig.CategoryPathSeparators, StringSplitOptions.RemoveEmptyEntries);
                CyConfigCategoryCollection coll = this;
                CyConfigCategory cat = null;
                foreach (string name in names) {
                    cat = coll[name];
                    if (cat == null) {
                        if (!createIfNotFound) {
                            return null;
                        }
                        cat = new CyConfigCategory(name);
                        // Going through Add raises Added and marks each collection along the path
                        // as changed.
                        coll.Add(cat);
                    }
                    // The next name is looked up among the children of the category just found or
                    // created.
                    coll = cat.Categories;
                }
                return cat;
            }
        }
        
        /// <summary>
        /// Finds a category by path without creating anything.
        /// </summary>
        public CyConfigCategory FindCategory(string keyOrPath) {
            return this[keyOrPath, false];
        }
        
        public CyConfigBase Parent {
            get {
                return this._parent;
            }
            set {
                this._parent = value;
            }
        }
        
        public string FullPath {
            get {
                if (this._parent != null) {
                    return this._parent.FullPath;
                }
                return null;
            }
        }
        
        public CyConfig Configuration {
            get {
                if (this._parent != null) {
                    return this._parent.Configuration;
                }
                return null;
            }
        }
        
        /// <summary>
        /// Reads every "category" child element of the node the navigator stands on.
        /// </summary>
        internal void Load(XPathNavigator nav) {
            // Works on a clone so the caller's navigator stays on its node.
            XPathNavigator child = nav.Clone();
            if (!child.MoveToFirstChild()) {
                return;
            }
            do {
                // The element name is matched without regard to case.
                if (child.NodeType == XPathNodeType.Element && string.Compare(child.Name, "category", true) == 0) {
                    CyConfigCategory cat = new CyConfigCategory();
                    cat.Load(child.Clone());
                    CyConfigCategory existing = this[cat.ItemName];
                    if (existing != null) {
                        // A loaded category replaces an existing one of the same name: the old one
                        // is unhooked and Removed is raised, so the Add below does not throw.
                        this.Remove(existing);
                    }
                    this.Add(cat);
                }
            } while (child.MoveToNext());
        }
        
        internal void Save(XmlDocument doc, XmlElement parent) {
            foreach (CyConfigCategory cat in this.InnerList) {
                cat.Save(doc, parent);
            }
        }
        
        public object Clone() {
            CyConfigCategoryCollection clonedCollection = new CyConfigCategoryCollection();
            foreach (CyConfigCategory item in this.InnerList) {
                // Each child is re-added through Add, so the copy hooks its own handlers and, once
                // it holds any item, reports HasChanges true; its Parent is null and its Changed
                // has no subscribers.
                clonedCollection.Add(item.Clone());
            }
            return clonedCollection;
        }
        
        public event CyConfigBaseEventHandler Changed;
        
        public bool HasChanges {
            get {
                bool categoriesChanged = false;
                foreach (CyConfigCategory category in this.InnerList) {
                    if (category.HasChanges) {
                        categoriesChanged = true;
                    }
                }
                return (this._hasChanges || categoriesChanged);
            }
            set {
                this._hasChanges = value;
            }
        }
        
        public void AcceptChanges() {
            foreach (CyConfigCategory category in this.InnerList) {
                // Children are cleared first, so HasChanges is false once this returns.
                category.AcceptChanges();
            }
            this._hasChanges = false;
        }
        
        public void OnChanged(object sender, CyConfigBaseEventArgs e) {
            // An exception from a subscriber is logged and swallowed, so it does not reach Add,
            // Remove or the child that raised the event; subscribers after the failing one are not
            // called.
            try {
                this._hasChanges = true;
                if (this.Changed != null) {
                    this.Changed.Invoke(sender, e);
                }
            }
            catch (Exception ex) {
                Logging.Log(this, Resource.ConfLib_logOnChanged, ex.ToString(), LoggingType.ExceptionCaught);
            }
        }
        
        public void ResetChanged() {
            // Detaches every subscriber of this collection; the children stay hooked to OnChanged,
            // so _hasChanges is still set by their changes.
            lock (this) {
                if (this.Changed != null) {
                    foreach (System.Delegate d in this.Changed.GetInvocationList()) {
                        this.Changed -= ((CyConfigBaseEventHandler)(d));
                    }
                }
            }
        }
    }
}
