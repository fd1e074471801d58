namespace Brivelin.CyGUI.Base.Design
{
    /// <summary>
    /// Represents the method that handles an event that is raised when the value of a CyImageListPanel control changes.
    /// </summary>
    public delegate void CyImageListPanelEventHandler(object sender, CyImageListPanelEventArgs ilpea);
}
