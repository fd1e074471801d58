namespace DraraLio
{
    /// <summary>
    /// Progress report of the solvers: what happens, who reports it and the data that goes with it
    /// (for example the iteration count).
    /// </summary>
    public class MeFemEventArgs
    {
        public string description;
        public object sender;
        public object data;

        public MeFemEventArgs(string description, object sender, object data)
        {
            this.description = description;
            this.sender = sender;
            this.data = data;
        }
    }
}
