/*
 * Which custom hatch set to use: all, standard or user.
 */
namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    public enum CustomHatchFile
    {
        all,
        standard,
        user
    }
}
