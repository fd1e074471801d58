namespace Brivelin.PlugIns.PsiTherm3D.Printout
{
    /// <summary>
    /// Helper class for printing
    /// </summary>
    public class ProtocolText
    {
        // members
        private string line = "";

		/// <summary>
		/// Constructor 
		/// </summary>
        public ProtocolText(string line)
        {
            // Holds one line of the calculation log, stored as given.
            this.line = line;
        }

		/// <summary>
		/// Line
		/// </summary>
        public string Line
        {
            get
            {
                return line;
            }
            set
            {
                line = value;
            }
        }
    }
}
