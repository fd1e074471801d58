/*
 * Holds an INI-style file as an ordered list of named sections, each holding string key/value
 * entries. Read parses a file line by line into sections, and Write produces the same layout
 * again. The typed GetValue and SetValue overloads find a section by name and forward to it. A
 * missing section yields the default on reads and is ignored on writes. A one-entry cache of the
 * last section found speeds up repeated lookups by the same name.
 */
namespace Brivelin.PrilaZo.Configuration {
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Text;
    using Brivelin.PrilaZo.Collections;

    public class IniFile : ICloneable
    {
        private string fileName;
        private readonly BaseList<IniFileSection> sections;
        /// <summary>
        /// Cache for the private section indexer. Read resets it because it clears the section
        /// list.
        /// </summary>
        private IniFileSection lastSection;

        public IniFile() {
            this.fileName = string.Empty;
            this.sections = new BaseList<IniFileSection>();
        }
        
        /// <summary>
        /// The new BaseList copies section references, so both IniFile objects share the same
        /// section instances, and value changes made through one are seen by the other.
        /// </summary>
        public IniFile(IniFile source) {
            this.fileName = source.fileName;
            this.sections = new BaseList<IniFileSection>(source.sections);
        }
        
        public object Clone() {
            return new IniFile(this);
        }

        public string FileName {
            get { return fileName; }
        }
        
        /// <summary>
        /// When the section counts differ, the destination's sections are replaced with clones.
        /// Otherwise each section is copied onto the one at the same index, names included. A null
        /// destination is ignored.
        /// </summary>
        public void CopyValuesTo(IniFile destFile) {
            if (destFile == null) return;
            destFile.fileName = fileName;
            if (destFile.sections.Count != sections.Count) {
                destFile.sections.Clear();
                foreach (IniFileSection thisDesc in sections) {
                    destFile.sections.Add((IniFileSection)thisDesc.Clone());
                }
            }
            else {
                for (int i = 0; i < sections.Count; i++) {
                    sections[i].CopyValuesTo(destFile.sections[i]);
                }
            }
        }
        
        public void CopyValuesFrom(IniFile sourceFile) {
            if (sourceFile == null) return;
            sourceFile.CopyValuesTo(this);
        }

        public bool SectionExists(string section) {
            return (this[section] != null);
        }
        
        public bool KeyExists(string section, string key) {
            IniFileSection thisSection = this[section];
            return (thisSection != null && thisSection.KeyExists(key));
        }
        
        /// <summary>
        /// A missing file returns early with the current contents kept. Otherwise all sections are
        /// discarded before parsing. Lines starting with # are comments. Any key=value line that
        /// comes before the first section header is dropped. Errors are logged, and whatever was
        /// parsed up to that point is kept.
        /// </summary>
        public void Read(string path) {
            if (!File.Exists(path)) return;
            sections.Clear();
            lastSection = null;
            StreamReader reader = null;
            try {
                reader = new StreamReader(path, System.Text.Encoding.Default);
                string line = null;
                IniFileSection currentSection = null;
                while ((line = reader.ReadLine()) != null) {
                    if (!line.StartsWith("#")) {
                        int p1 = line.IndexOf("[");
                        int pEq = line.IndexOf("=");
                        // A bracket counts as a section header only if no = appears before it. For
                        // example, "[Main]" gives section Main, while "a=b[1]" is read as key a
                        // with value "b[1]".
                        if (p1 >= 0 && (pEq < 0 || pEq > p1)) {
                            p1++;
                            int p2 = line.LastIndexOf("]");
                            // The name must have at least one character, so "[]" is not a header.
                            // It then falls through to the key check and is skipped because it has
                            // no =.
                            if (p2 >= 0 && p2 > p1) {
                                currentSection = new IniFileSection(line.Substring(p1, p2 - p1));
                                sections.Add(currentSection);
                                continue;
                            }
                        }
                        int p3 = line.IndexOf("=");
                        // An = at position 0 gives an empty key and is skipped. Key and value are
                        // not trimmed, so "a = b" stores key "a " with value " b". A repeated key
                        // overwrites the earlier value.
                        if (currentSection != null && p3 > 0) {
                            string name = line.Substring(0, p3);
                            p3++;
                            string value = line.Substring(p3, line.Length - p3);
                            currentSection.SetValue(name, value);
                        }
                    }
                }
            }
            catch (Exception ex) {
                Logging.Log(this, "Error reading ini file. ", ex.Message, LoggingType.ExceptionCaught);
            }
            finally {
                if (reader != null) reader.Dispose();
            }
        }
        
        /// <summary>
        /// Overwrites the file and puts a blank line between sections. Entries appear in the
        /// dictionary's enumeration order. Errors are logged, not thrown.
        /// </summary>
        public void Write(string path) {
            StreamWriter writer = null;
            try {
                writer = new StreamWriter(path, false, Encoding.Default);
                bool first = true;
                foreach (IniFileSection desc in sections) {
                    if (!first) writer.WriteLine(System.String.Empty);
                    writer.WriteLine("[{0}]", desc.Name);
                    first = false;
                    foreach (KeyValuePair<string, string> pair in desc.Entries) {
                        writer.WriteLine("{0}={1}", pair.Key, pair.Value);
                    }
                }
            }
            catch (Exception ex) {
                Logging.Log(this, "Error writing ini file. ", ex.Message, LoggingType.ExceptionCaught);
            }
            finally {
                if (writer != null) writer.Dispose();
            }
        }
        
        public bool GetValue(string section, string key, bool defaultValue) {
            IniFileSection thisSection = this[section];
            if (thisSection != null) return thisSection.GetValue(key, defaultValue);
            else return defaultValue;
        }
        
        public string GetValue(string section, string key, string defaultValue) {
            IniFileSection thisSection = this[section];
            if (thisSection != null) return thisSection.GetValue(key, defaultValue);
            else return defaultValue;
        }
        
        public double GetValue(string section, string key, double defaultValue) {
            IniFileSection thisSection = this[section];
            if (thisSection != null) return thisSection.GetValue(key, defaultValue);
            else return defaultValue;
        }
        
        public int GetValue(string section, string key, int defaultValue) {
            IniFileSection thisSection = this[section];
            if (thisSection != null) return thisSection.GetValue(key, defaultValue);
            else return defaultValue;
        }
        
        public double[] GetValues(string section, string key, double[] defaultValues) {
            IniFileSection thisSection = this[section];
            if (thisSection != null) return thisSection.GetValues(key, defaultValues);
            else return defaultValues;
        }
        
        /// <summary>
        /// None of the SetValue overloads create a section. Writing to an unknown section does
        /// nothing.
        /// </summary>
        public void SetValue(string section, string key, bool newValue) {
            IniFileSection thisSection = this[section];
            if (thisSection != null) thisSection.SetValue(key, newValue);
        }
        
        public void SetValue(string section, string key, string newValue) {
            IniFileSection thisSection = this[section];
            if (thisSection != null) thisSection.SetValue(key, newValue);
        }
        
        public void SetValue(string section, string key, double newValue) {
            IniFileSection thisSection = this[section];
            if (thisSection != null) thisSection.SetValue(key, newValue);
        }
        
        public void SetValue(string section, string key, int newValue) {
            IniFileSection thisSection = this[section];
            if (thisSection != null) thisSection.SetValue(key, newValue);
        }
        
        public void SetValues(string section, string key, double[] newValues) {
            IniFileSection thisSection = this[section];
            if (thisSection != null) thisSection.SetValues(key, newValues);
        }
        
        /// <summary>
        /// Looks in the cache first, then scans in order. With two sections of the same name, the
        /// first one is always returned.
        /// </summary>
        private IniFileSection this[string sec] {
            get {
                if (lastSection != null) {
                    if (lastSection.Name == sec) return lastSection;
                }
                foreach (IniFileSection desc in sections) {
                    if (desc.Name == sec) {
                        lastSection = desc;
                        return desc;
                    }
                }
                return null;
            }
        }
        
        /// <summary>
        /// Returns null when either the section or the key is missing.
        /// </summary>
        public virtual string this[string section, string key] {
            get {
                try {
                    IniFileSection thisSection = this[section];
                    if (thisSection != null) return thisSection[key];
                }
                catch (System.Exception ex) {
                    Logging.Log(this, "Error reading desc item. ", ex.Message, LoggingType.ExceptionCaught);
                }
                return null;
            }
        }
    }
}
