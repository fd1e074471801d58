namespace DraraLio.Fem2DHeat.Plot
{
    /// <summary>
    /// Element of a locked circular list.
    /// </summary>
    public interface IPlotListElement
    {
        // unlock circle list after all opertaions with it
        void Unlock();    
    }
}
