namespace Brivelin.CyAEC.Elements {
    
    
    /// <summary>
    /// Writes the different modi of BaseOpeningContour Intersection settings
    /// </summary>
    public enum IntersectionMode {
        
        /// <summary>
        /// Always intersect the Contour
        /// </summary>
        Always,
        
        /// <summary>
        /// Never intersect the Contour
        /// </summary>
        Never,
        
        /// <summary>
        /// Diese Stufe ist nicht im Gebrauch.
        /// </summary>
        NotInUsed1,
        
        /// <summary>
        /// Diese Stufe ist nicht im Gebrauch.
        /// </summary>
        NotInUsed2,
        /// <summary>
        /// The fifth member, ordinal 4. The two unused members before it keep its position, so
        /// removing them would shift this value.
        /// </summary>
        AdjustItselfOnly,
    }
}
