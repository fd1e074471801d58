namespace Brivelin.CyMath.HiddenLine.Tools
{
    /// <summary>
    /// A visible segment found by HiddenLine, handed to OnCreatePolyLines; Tag is the object the
    /// segment's face was given with.
    /// </summary>
    public interface IVisSeg
    {
        object Tag { get; }
    }
}
