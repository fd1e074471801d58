using System;

namespace Brivelin.CyGUI.Base
{
    /// <summary>
    /// Bit flags that can be combined with |. Bit 0x08 is not used, and None means no optional
    /// buttons.
    /// </summary>
    [Flags]
	public enum DialogCreateFlags
    {
        None               = 0x00,
        ApplyButton        = 0x01,
        DefaultButton      = 0x02,
        HelpButton         = 0x04,
        PresetNewButton    = 0x10,
        PresetOpenButton   = 0x20,
        PresetSaveButton   = 0x40,
        SizableArrow       = 0x100, 
        Preview3DButton    = 0x200,
        OptionsButton	   = 0x400,
        TitleBar           = 0x800,
        ShowInitially      = 0x1000,
        AutoInitialize     = 0x2000,
        IsNonModalDialog   = 0x4000,
        // Named by the main program's views (008).
        DisableUseGuidForStorage = 0x8000,
        ShowMessageForGuid = 0x10000,
        Modal              = 0x20000,
        Snap               = 0x40000,
        // names of other versions the 013 files use: same-meaning values, the rest added at the end.
        CloseOnClose = 0x80000,
        CloseOnEsc = 0x100000,
        FinishOnCancel = 0x200000,
        FinishOnOK = 0x400000,
        // names of another version the 013 files use, on free bits
        OkCancel = 0x800000,
        ShowFlyCat = 0x1000000,
        // names of another version 002 uses
        OK = OkCancel,
        Cancel = OkCancel,
        // name of another version 024 uses
        Default = None
    };
}
