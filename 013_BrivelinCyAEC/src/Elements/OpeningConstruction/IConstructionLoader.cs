/*
 * Contract for loading a construction from a named file.
 */
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
  public interface IConstructionLoader : ILoader, IBrivelinLoader
  {
    Construction Load(string fileName);
  }
}
