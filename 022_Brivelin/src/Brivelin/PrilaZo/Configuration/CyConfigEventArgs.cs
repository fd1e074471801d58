namespace Brivelin.PrilaZo.Configuration {
    
    
    /// <summary>
    /// Event data typed for CyConfig, hiding the base Item with a typed property.
    /// </summary>
    public class CyConfigEventArgs : CyConfigBaseEventArgs {
        
        public CyConfigEventArgs(CyConfig item, CyConfigBaseAction action) : 
                base(item, action) {
        }
        
        public new CyConfig Item {
            get {
                return ((CyConfig)(base.Item));
            }
            set {
                base.Item = value;
            }
        }
    }
}
