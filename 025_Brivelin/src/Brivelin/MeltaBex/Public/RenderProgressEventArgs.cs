using System;

namespace Brivelin.MeltaBex.Public 
{
  //
  // RenderProgressEventArgs class
  //

  /// <summary>
  /// Event arguments class used when asynchronous rendering is performed.
  /// </summary>
  public class RenderProgressEventArgs : EventArgs
  {
    /// <summary>
    /// Set this member to true to abort current rendering asynchronously at the next
    /// possible time.
    /// </summary>
    public bool Abort;

    /// <summary>
    /// When a progress event occures, this member contains the progress in the range 0..1.
    /// </summary>
    public double Progress;
  }
}
