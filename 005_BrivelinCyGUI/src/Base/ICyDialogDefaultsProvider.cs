/*
 * Reads and writes dialog defaults through CyDialogDefaultsEventArgs, reporting success as a bool.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogDefaultsProvider
    {
        bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs);
        bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs);
    }
}
