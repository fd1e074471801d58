/*
 * Contract for loading layout properties from a named file, with preview support.
 */
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyAEC.Elements.Layer
{
  public interface ILayoutLoader : IBrivelinLoader, ILoader, ILoaderPreviewProvider
  {
    BaseLayoutProperties Load(string fileName);
  }
}
