using System;
using System.Collections.Generic;

namespace Brivelin.CyCatalog.Addresses
{
    /// <summary>
    /// An occupation group of the address catalog: its id, its occupation names and the
    /// categories, main categories and further education that go with it.
    /// </summary>
    public class BusinessSegmentInfo
    {
        private string _id = string.Empty;
        private List<string> _names = new List<string>();
        private List<string> _categories = new List<string>();
        private List<string> _mainCategories = new List<string>();
        private List<string> _furtherEducation = new List<string>();

        public BusinessSegmentInfo()
        {
        }

        public BusinessSegmentInfo(List<string> names, string id)
        {
            _names = names;
            _id = id;
        }

        public BusinessSegmentInfo(string name, string id)
        {
            _names.Add(name);
            _id = id;
        }

        public string ID
        {
            get { return _id; }
            set { _id = value; }
        }

        /// <summary>
        /// The first occupation name, or empty when the group has none.
        /// </summary>
        public string Name
        {
            get { return _names.Count > 0 ? _names[0] : string.Empty; }
        }

        public List<string> Names
        {
            get { return _names; }
            set { _names = value; }
        }

        public List<string> Categories
        {
            get { return _categories; }
            set { _categories = value; }
        }

        public List<string> MainCategories
        {
            get { return _mainCategories; }
            set { _mainCategories = value; }
        }

        public List<string> FurtherEducation
        {
            get { return _furtherEducation; }
            set { _furtherEducation = value; }
        }
    }
}
