/*
 * Contract for writing a construction to a named file, returning a bool.
 */
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
  public interface IConstructionWriter : IBrivelinWriter, IWriter
  {
    bool Write (Construction construction, string fileName);
  }
}
