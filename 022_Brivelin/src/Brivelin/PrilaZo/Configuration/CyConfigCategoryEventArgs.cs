namespace Brivelin.PrilaZo.Configuration {
    
    
    /// <summary>
    /// Event data typed for CyConfigCategory, hiding the base Item with a typed property.
    /// </summary>
    public class CyConfigCategoryEventArgs : CyConfigBaseEventArgs {
        
        public CyConfigCategoryEventArgs(CyConfigCategory item, CyConfigBaseAction action) : 
                base(item, action) {
        }
        
        public new CyConfigCategory Item {
            get {
                return ((CyConfigCategory)(base.Item));
            }
            set {
                base.Item = value;
            }
        }
    }
}
