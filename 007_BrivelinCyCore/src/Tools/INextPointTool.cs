using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Tools
{
    /// <summary>
    /// Provide access to distance and angle from current mouseClick 
    /// and the previews one.
    /// </summary>
    public interface INextPointTool
    {
        /// <summary>
        /// Distance from PreviousPoint to the current mouse position.
        /// </summary>
        double CurrentDistance { get; }
        /// <summary>
        /// Angle between PreviousPoint and the current point.
        /// </summary>
        double CurrentAngle { get; }
        Vector3 PreviousPoint { get; }
    }
}
