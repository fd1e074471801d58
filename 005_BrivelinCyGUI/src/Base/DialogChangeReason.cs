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
        Selection,
        // names of other versions the 013 files use: same-meaning values, the rest added at the end.
        Any,
        Appearance,
        Applied,
        ApplyButtonPressed,
        ApplyValues,
        ButtonClicked,
        Cancel,
        Cancelled,
        ChangedColor,
        ChangedOther,
        ChangedOwnProps,
        ChangedVisuMaterials,
        ChildrenInitialized,
        Color,
        ConfigPropertyValueChanged,
        CreateObject,
        DISPLAY,
        Data,
        DataChanged,
        DataFile,
        DataPropertyValueChanged,
        DefaultsLoading,
        DialogClosed,
        DialogClosedOk,
        DialogPageChange,
        File_Changed,
        GUI_INIT,
        Geometry,
        IncrementalAppliedData,
        Info,
        Init,
        InitialState,
        Initialize,
        Insert,
        MaterialsReloaded,
        MaterialsSelected,
        Name,
        ObjectRepresentation,
        Ok,
        OkButtonPressed,
        OnlyMove,
        Open,
        PageAdded,
        Preview,
        PreviewChanged,
        PropertiesAssignedToObject,
        Properties_Changed,
        Representation_Changed,
        ShowState,
        SizeChanged,
        SolidGeometry,
        Style,
        Subtype_Changed,
        TextureChanged,
        UserInput,
        ValueChanged,
        Visualization,
        VisualsChanged,
        WholeDialog,
        Apply = ApplyData,
        ChangedMaterial = MaterialChanged,
        Reset = PageReset,
        TextureTransformChanged = TextureTransformed,
        UnknownChanged = Unknown,
        // name of another version 006 uses
        Undo
    };

}
