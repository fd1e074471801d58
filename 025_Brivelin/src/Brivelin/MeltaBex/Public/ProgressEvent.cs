/*
 * Progress delegate in the sender-plus-args shape, carrying RenderProgressEventArgs.
 */
namespace Brivelin.MeltaBex.Public
{
  public delegate void ProgressEventFunc(
    object sender,
    RenderProgressEventArgs e);
}
