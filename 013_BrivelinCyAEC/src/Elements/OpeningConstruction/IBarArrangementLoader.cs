/*
 * Contract for loading a bar arrangement from a named file.
 */
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
  public interface IBarArrangementLoader : ILoader
  {
    BarArrangement Load(string fileName);
  }
}
