/*
 * Event arguments for option changes that expose the affected item typed as CyConfigOption.
 */
namespace Brivelin.PrilaZo.Configuration {
    
    
    public class CyConfigOptionEventArgs : CyConfigBaseEventArgs {
        
        public CyConfigOptionEventArgs(CyConfigOption option, CyConfigBaseAction action) : 
                base(option, action) {
        }
        
        /// <summary>
        /// Hides the base Item. The getter casts, so an item of any other type stored in the base
        /// throws InvalidCastException here.
        /// </summary>
        public new CyConfigOption Item {
            get {
                return ((CyConfigOption)(base.Item));
            }
            set {
                base.Item = value;
            }
        }
    }
}
