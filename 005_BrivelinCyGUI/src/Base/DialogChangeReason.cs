namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Explains why dialog data changed, so that handlers can decide what to refresh.
	/// </summary>
	public enum DialogChangeReason
    {
        /// <summary>
        /// Not specified
        /// </summary>
        Unknown,
        /// <summary>
        /// Primary/main parameter has been changed
        /// </summary>
        VisualParamChanged,
        /// <summary>
        /// Secondary/sub parameter has been changed
        /// </summary>
        VisualSubParamChanged,
        /// <summary>
        /// Non visual parameter f.e. options
        /// </summary>
        NonVisualParamChanged,
        /// <summary>
        /// Material changed
        /// </summary>
        MaterialChanged,
        /// <summary>
        /// Texture transform changed
        /// </summary>
        TextureTransformed,
        /// <summary>
        /// All data changed
        /// </summary>
        ApplyData,
        /// <summary>
        /// Dialog is closed
        /// </summary>
        FinishingDialog,
        /// <summary>
        /// Page reset to its data
        /// </summary>
        PageReset,
        Selection
    };

}
