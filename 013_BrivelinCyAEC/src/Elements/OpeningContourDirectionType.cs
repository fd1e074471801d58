namespace Brivelin.CyAEC.Elements {
    
    
    /// <summary>
    /// Represents the different types of BaseOpeningContour Direction types
    /// </summary>
    public enum OpeningContourDirectionType {
        
        /// <summary>
        /// Diese Stufe ist undefiniert. Sie wird nicht benutzt.
        /// </summary>
        DepthDirectional,
        
        /// <summary>
        /// Diese Stufe ist undefiniert. Sie wird nicht benutzt.
        /// </summary>
        DepthCentered,
        
        /// <summary>
        /// The default mode, penetrates material by the depth of the object.
        /// </summary>
        InfinitePositive,
        
        /// <summary>
        /// Penetrate Material in negative direction by the depth of the object
        /// </summary>
        InfiniteNegative,
        
        /// <summary>
        /// Penetrate Material in positive and negative direction 
        /// </summary>
        Infinite,
    }
}
