namespace Brivelin.CyAEC.Elements {
    using System;
    using Brivelin.CyAEC.Collections;
    using Brivelin.CyCore;
    
    
    /// <summary>
    /// Repr艤entiert eine AEC-Entit黹 im AEC-Baum.
    /// </summary>
    public interface IAECElement : IBaseObject, ICloneable, IComparable {
        
        /// <summary>
        /// Repr艤entiert die 黚ergeordnete AECElement-Entit鋞 oder null, falls die aktuelle Entit鋞 keine 黚ergeordnete besitzt.
        /// </summary>
        IAECElement Parent {
            // Null marks an element with no parent.
            get;
            set;
        }
        
        /// <summary>
        /// Repr艤entiert die untergeordneten Entit鋞n.
        /// </summary>
        AECElementList Children {
            get;
        }
        
        /// <summary>
        /// Repr艤entiert den Ebenen-Index der Entit鋞.
        /// </summary>
        double Level {
            // Level is a double, not an int, so it can hold values between whole levels.
            get;
            set;
        }
        
        /// <summary>
        /// Gibt an, ob die Entität ein Baum-Element ist.
        /// </summary>
        bool IsTreeElement {
            get;
        }
        
        /// <summary>
        /// F黦t einen C-Structure-Entit鋞n　Baum.
        /// </summary>
        /// <param name="childElement">Kind-Entit鋞.</param>
        /// <param name="undoRedo">Gibt an, ob UndoRedo-Manager benachrichtigt werden soll.</param>
        /// <returns>0, falls erfolgreich, ansonsten ist ein Wert ungleich Null.
        /// </returns>
        int AddChildElement(IAECElement childElement, bool undoRedo);
        
        /// <summary>
        /// Entfernt eine C-Structure-Element an Baum.
        /// </summary>
        void RemoveChildElement(IAECElement childElement, bool undoRedo);
        
        /// <summary>
        /// L鰏cht die gesamte Unterstruktur.
        /// </summary>
        void RemoveChildren();
    }
}
