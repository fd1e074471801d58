namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Chooses which pages or data objects receive dialog events.
	/// </summary>
	public enum PageEventHandlingType
	{
        FirstPageDataObject,
        FirstPageDataParent,
        SelectedPageDataObject,
        SelectedPageDataParent,
        AllPages,
        EachDataObjectOnce,
        None,
        OnSelChangedApply,
        OnButtonApply,
        OnlyPresentedData,
        Delegate,
        Import,
        Local
	}
}
