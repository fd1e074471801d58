/*
 * Preset handling in three steps: initialize the data, then load or save it, each reporting a
 * bool.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogPresetProvider
    {
        void InitPresetData();
        bool LoadPresetData();
        bool SavePresetData();
    }
}
