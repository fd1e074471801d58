using System.Drawing;

namespace DraraLio.MeFemThermEvents
{
    /// <summary>
    /// Maps a world coordinate of a plot to a device point.
    /// </summary>
    public delegate void OnPlotWtoDcEventHandler(object sender, float wcX, float wcY, out Point dcPos);
}
