namespace Brivelin.CyAEC
{
    /// <summary>
    /// The file type ids the IO registry gave the AEC file types when they were registered
    /// (0 until then).
    /// </summary>
    internal class FileTypeIds
    {
        /// <summary> Id of the custom layout file type. </summary>
        public int Layout;

        /// <summary> Id of the custom opening construction file type. </summary>
        public int OpeningConstruction;

        /// <summary> Id of the custom bar arrangement file type. </summary>
        public int BarArrangement;
    }
}
