namespace Brivelin.CyAEC {
    using Brivelin.CyAEC;
    
    
    /// <summary>
    /// Represents the method that will handle AECManager events.
    /// </summary>
    public delegate void AECManagerEventHandler(AECManagerEventArgs e);
}
