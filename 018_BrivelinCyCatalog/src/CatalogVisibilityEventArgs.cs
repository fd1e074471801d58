using System;

namespace Brivelin.CyCatalog
{
    public class CatalogVisibilityEventArgs : EventArgs
    {
        private readonly bool _value;

        public CatalogVisibilityEventArgs(bool value)
        {
            _value = value;
        }

        public bool Visible
        {
            get { return _value; }
        }
    }
}
