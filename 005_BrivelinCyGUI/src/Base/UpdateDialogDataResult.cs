namespace Brivelin.CyGUI.Base
{
    /// <summary>
    /// The outcome of an UpdateDialog operation.
    /// </summary>
    public enum UpdateDialogDataResult
    {
        /// <summary>
        /// No operation defined
        /// </summary>
        NoOperation,
        /// <summary>
        /// Data object type is invalid for UpdateDialog operation
        /// </summary>
        DataTypeInvalid,
        /// <summary>
        /// Data object validated for UpdateDialog operation
        /// </summary>
        DataValidated,
        /// <summary>
        /// Data object invalidated by UpdateDialog operation
        /// </summary>
        DataInvalid,
        /// <summary>
        /// A dialog update operation is triggered
        /// </summary>
        DialogUpdated,
        /// <summary>
        /// Dialog mapping is incomplete or dialog initialization is not correctly configured
        /// </summary>
        DialogIndeterminate
    }
}
