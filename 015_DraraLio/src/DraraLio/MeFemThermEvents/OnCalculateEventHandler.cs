namespace DraraLio.MeFemThermEvents
{
    /// <summary>
    /// Progress of a calculation.
    /// </summary>
    public delegate void OnCalculateEventHandler(MeFemEventArgs e);
}
