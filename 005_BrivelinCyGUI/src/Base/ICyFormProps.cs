/*
 * Window placement values: normal bounds, window state as an int, iconized position and
 * visibility, all of them settable.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyFormProps
    {
        int NormalLeft { get; set; }
        int NormalTop { get; set; }
        int NormalWidth { get; set; }
        int NormalHeight { get; set; }
        int WindowState { get; set; }
        int IconizedLeft { get; set; }
        int IconizedTop { get; set; }
        bool Visible { get; set; }
    }
}
