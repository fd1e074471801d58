using System;

namespace Brivelin.CyCatalog
{
    public class CatalogFileEventArgs : EventArgs
    {
        private readonly string _value;

        public CatalogFileEventArgs(string value)
        {
            _value = value;
        }

        public string FileName
        {
            get { return _value; }
        }
    }
}
