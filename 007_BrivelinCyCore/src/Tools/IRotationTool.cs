namespace Brivelin.CyCore.Tools
{
    /// <summary>
    /// Erlaubt den Zugriff auf den aktuellen Rotationswinkel.
    /// </summary>
    public interface IRotationTool
    {
        /// <summary>
        /// Write only; the tool gets the angle but never reports it back.
        /// </summary>
        double CurrentAngle { set; }
    }
}
