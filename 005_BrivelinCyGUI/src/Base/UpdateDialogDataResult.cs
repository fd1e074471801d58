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
        DialogIndeterminate,
        // names of other versions the 013 files use: same-meaning values, the rest added at the end.
        AllChanges,
        AllItems,
        Changed,
        ControlContentChanged,
        ControlsToObject,
        DataChanged,
        DataInitialized,
        DialogChanged,
        DialogControlsUpdated,
        DialogDataInitialized,
        Error,
        ErrorDataObject,
        Failed,
        Failure,
        InvalidSourceData,
        Items,
        NoData,
        NotApplicable,
        Nothing,
        ObjectChanged,
        ObjectToControls,
        Ok,
        OtherValues,
        ProgrammingError,
        ScopeBox,
        SelectionChanged,
        SourceDataUpdated,
        Success,
        TooltipsOnly,
        Unchanged,
        Unknown,
        UpdateCanceled,
        UpdateOk,
        UpdateProperties,
        UpdatedDataObject,
        Visualization,
        controlsUpdated,
        errorDataNull,
        ok,
        DataNotValid = DataInvalid,
        DataObjectIsInvalidType = DataTypeInvalid,
        DialogDataUpdated = DialogUpdated,
        NoChanges = NoOperation,
        None = NoOperation,
        UpdatedDialog = DialogUpdated,
        dataUpdated = DataValidated,
        // names of another version 010 uses
        Updated = DialogUpdated,
        UPDATED = DialogUpdated,
        UP_TO_DATE = NoOperation,
        NoUpdate = NoOperation,
        NoChange = NoOperation,
        NotUpdated = NoOperation,
        eNone = NoOperation,
        NoActionRequired = NoOperation,
        eOk = Ok,
        GoOn = Ok,
        eOKSomeFewCorrections = Ok,
        LoadDialog = ObjectToControls,
        Data2Dialog = ObjectToControls,
        DataToDialog = ObjectToControls,
        Dialog2Data = ControlsToObject,
        DataFromDialog = ControlsToObject,
        WRITE_BACK = ControlsToObject,
        FatalError = Error,
        PROBLEM_OCCURRED = Error,
        SettingDialogValuesItemSelection = SelectionChanged,
        ProcessingUserInput = ControlContentChanged,
        ActionRequired = Changed,
        External,
        // names of another version 024 uses
        ACCEPTED = Ok,
        FAILURE = Failure,
        NothingDone = NoOperation,
        Successful = Success,
        ControlsFilledIn,
        Correct,
        DataFilledIn,
        DataNotUpdated,
        DialogOnly,
        Disable,
        Finished,
        INVALID_DIALOG_DATA,
        Ignored,
        InvalidDataSource,
        ModelDataUpdated,
        Modified,
        NullPointerWarning,
        ObjectOnly,
        QUIT,
        Reset,
        UPDATED_AND_APPLIED,
        UPDATED_DIALOG_DATA,
        UPDATED_FROM_DATA,
        Update,
        UpdateControls,
        UpdateData,
        UpdatedControlData,
        UpdatedFormData,
        Wrong
    }
}
