/*
 * One named INI section storing every value as a string in a BaseDictionary. The typed setters
 * format values with XmlConvert before storing them, and the typed getters parse them back the
 * same way. A missing, empty or unparsable value falls back to the caller's default, and a parse
 * error is logged. Double arrays are kept as one comma-separated string.
 */
namespace Brivelin.PrilaZo.Configuration {
    using System;
    using System.Text;
    using System.Xml;
    using Brivelin.PrilaZo.Collections;
    
    
    public class IniFileSection : ICloneable {
        
        private string _name;

        private readonly BaseDictionary<string, string> entries;

        public IniFileSection(string name) {
            this._name = name;
            this.entries = new BaseDictionary<string, string>();
        }
        
        /// <summary>
        /// The entry dictionary is cloned, so the copy's entries can change without affecting the
        /// source.
        /// </summary>
        public IniFileSection(IniFileSection source) {
            this._name = source._name;
            this.entries = ((BaseDictionary<string, string>)(source.entries.Clone()));
        }
        
        public object Clone() {
            return new IniFileSection(this);
        }
        
        public string Name {
            get {
                return this._name;
            }
        }
        
        protected internal BaseDictionary<string, string> Entries {
            get {
                return this.entries;
            }
        }
        
        /// <summary>
        /// Replaces the destination's name and all its entries with this section's. A null
        /// destination is ignored.
        /// </summary>
        public void CopyValuesTo(IniFileSection destDesc) {
            if ((destDesc == null)) {
                return;
            }
            destDesc._name = this._name;
            destDesc.entries.Clear();
            foreach (System.Collections.Generic.KeyValuePair<string, string> pair in this.entries) {
                destDesc.entries.Add(pair.Key, pair.Value);
            }
        }
        
        public void CopyValuesFrom(IniFileSection sourceDesc) {
            if ((sourceDesc == null)) {
                return;
            }
            sourceDesc.CopyValuesTo(this);
        }
        
        public bool KeyExists(string key) {
            return this.entries.ContainsKey(key);
        }
        
        /// <summary>
        /// XmlConvert accepts "true", "false", "1" and "0". Anything else is logged and the default
        /// is returned.
        /// </summary>
        public bool GetValue(string key, bool defaultValue) {
            string value = this[key];
            if (!(string.IsNullOrEmpty(value))) {
                try {
                    return System.Xml.XmlConvert.ToBoolean(value);
                }
                catch (System.Exception ex) {
                    Logging.Log(this, "Error loading config option value. Using default. ", ex.Message, LoggingType.ExceptionCaught);
                }
            }
            return defaultValue;
        }
        
        public string GetValue(string key, string defaultValue) {
            string value = this[key];
            if (!(string.IsNullOrEmpty(value))) {
                try {
                    return value;
                }
                catch (System.Exception ex) {
                    Logging.Log(this, "Error loading config option value. Using default. ", ex.Message, LoggingType.ExceptionCaught);
                }
            }
            return defaultValue;
        }
        
        /// <summary>
        /// XmlConvert is culture-invariant, so "1.5" parses the same on every machine and "1,5"
        /// fails and yields the default.
        /// </summary>
        public double GetValue(string key, double defaultValue) {
            string value = this[key];
            if (!(string.IsNullOrEmpty(value))) {
                try {
                    return System.Xml.XmlConvert.ToDouble(value);
                }
                catch (System.Exception ex) {
                    Logging.Log(this, "Error loading config option value. Using default. ", ex.Message, LoggingType.ExceptionCaught);
                }
            }
            return defaultValue;
        }
        
        public int GetValue(string key, int defaultValue) {
            string value = this[key];
            if (!(string.IsNullOrEmpty(value))) {
                try {
                    return System.Xml.XmlConvert.ToInt32(value);
                }
                catch (System.Exception ex) {
                    Logging.Log(this, "Error loading config option value. Using default. ", ex.Message, LoggingType.ExceptionCaught);
                }
            }
            return defaultValue;
        }
        
        /// <summary>
        /// The value is split on commas and each part parsed. For example, "1.5,2,3" gives {1.5, 2,
        /// 3}. A single bad part returns defaultValues as a whole, never a partial array.
        /// </summary>
        public double[] GetValues(string key, double[] defaultValues) {
            double[] values = defaultValues;
            string promptValue = this[key];
            if (!(string.IsNullOrEmpty(promptValue))) {
                try {
                    string[] valArray = promptValue.Split(',');
                    values = new double[valArray.Length];
                    for (int i = 0; (i < valArray.Length); i++) {
                        values[i] = System.Xml.XmlConvert.ToDouble(valArray[i]);
                    }
                }
                catch (System.Exception ex) {
                    Logging.Log(this, "Error loading config option (Values) data. ", ex.Message, LoggingType.ExceptionCaught);
                    return defaultValues;
                }
            }
            return values;
        }
        
        public void SetValue(string key, bool newValue) {
            this.SetValue(key, System.Xml.XmlConvert.ToString(newValue));
        }
        
        /// <summary>
        /// Adds or overwrites, so a key keeps one value and the last write wins.
        /// </summary>
        public void SetValue(string key, string newValue) {
            try {
                if (this.entries.ContainsKey(key)) {
                    this.entries[key] = newValue;
                }
                else {
                    this.entries.Add(key, newValue);
                }
            }
            catch (System.Exception ex) {
                Logging.Log(this, "Error loading config option value. Using default. ", ex.Message, LoggingType.ExceptionCaught);
            }
        }
        
        public void SetValue(string key, double newValue) {
            this.SetValue(key, System.Xml.XmlConvert.ToString(newValue));
        }
        
        public void SetValue(string key, int newValue) {
            this.SetValue(key, System.Xml.XmlConvert.ToString(newValue));
        }
        
        /// <summary>
        /// Joins values with commas and no trailing separator, for example {1.5, 2, 3} becomes
        /// "1.5,2,3". XmlConvert always uses a point as the decimal separator, so the commas stay
        /// unambiguous for GetValues. A null array is logged and nothing is stored.
        /// </summary>
        public void SetValues(string key, double[] newValues) {
            try {
                StringBuilder builder = new StringBuilder();
                for (int i = 0; (i < newValues.Length); i++) {
                    builder.Append(XmlConvert.ToString(newValues[i]));
                    if ((i < (newValues.Length - 1))) {
                        builder.Append(',');
                    }
                }
                this.SetValue(key, builder.ToString());
            }
            catch (System.Exception ex) {
                Logging.Log(this, "Error loading config option values. ", ex.Message, LoggingType.ExceptionCaught);
            }
        }
        
        /// <summary>
        /// A missing key raises inside the dictionary and is caught, so every lookup of an absent
        /// key is logged and returns null. The typed getters then treat that null as "use the
        /// default".
        /// </summary>
        public virtual string this[string key] {
            get {
                try {
                    return this.entries[key];
                }
                catch (System.Exception ex) {
                    Logging.Log(this, "Error reading desc item. ", ex.Message, LoggingType.ExceptionCaught);
                    return null;
                }
            }
        }
    }
}
