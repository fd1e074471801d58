namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    /// Represents the method that handles an event 
    /// </summary>
    public delegate void CatalogPathEventHandler(object sender, CatalogPathEventArgs e);
}
