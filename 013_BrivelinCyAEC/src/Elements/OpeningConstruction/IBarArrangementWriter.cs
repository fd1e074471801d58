/*
 * Contract for writing a bar arrangement to a named file, returning a bool.
 */
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
  public interface IBarArrangementWriter : IBrivelinWriter, IWriter
  {
    bool Write(BarArrangement barArrangement, string fileName);
  }
}
