namespace Brivelin.CyAEC {

    /// <summary>
    /// 鄋ersicht der unterst黷zten Decor-Kategorien
    /// </summary>
    /// <remarks>
    /// Gibt es unterst黷zte Materialkategorien in AEC, sind diese von der Enumeration AECCategoryType abgedeckt
    /// Bedurfte solche eine Erweiterung mit einer zus鋞zlichen Materialkategorie, so ist zu beachten, dass
    /// neben dem AECCategoryType auch noch die Class CategoryType um einen corresponding Wert zu erweitern ist.
    /// Alles andere gestaltet sich selbt钨dig:
    /// Beim Durchlesen des FileSystems wird der Sub-Folders Name abgefragt
    /// und die AECMaterialManager-Library erworben dann die entsprechende Category aus der CategorList.
    /// </remarks>
    public enum AECCategoryType {
    
        /// <summary>
        /// T黵en-Konstruktionen ist cd gemapt
        /// </summary>
        DoorConstructions = 100,
        
        /// <summary>
        /// T黵en ist td gemapt
        /// </summary>
        Doors = 101,
        
        /// <summary>
        /// Fensterkonstruktionen ist cw gemapt
        /// </summary>
        WindowConstructions = 102,
        
        /// <summary>
        /// Fenster ist tw gemapt
        /// </summary>
        Windows = 103,
        
        /// <summary>
        /// Dachfenster ist trw gemapt
        /// </summary>
        RoofWindows = 104,
        
        /// <summary>
        /// Layouts ist la gemapt
        /// </summary>
        Layouts = 105,
        
        /// <summary>
        /// Anordnungen von Leisten ist ba gemapt
        /// </summary>
        BarArrangement = 106,
        
        /// <summary>
        /// Nutzerdefinierte Kategorien sind standardm顢ig auf diesen Wert gelegt.
        /// </summary>
        Custom = 99,

        Schrauben = 107,

        HandledesignSet = 108,

        Blockaden = 109,
    }
}
