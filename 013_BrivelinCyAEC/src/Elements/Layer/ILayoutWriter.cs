/*
 * Contract for writing layout properties to a named file, returning a bool.
 */
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyAEC.Elements.Layer
{
  public interface ILayoutWriter : IBrivelinWriter, IWriter
  {
    bool Write(BaseLayoutProperties layoutProps, string fileName);
  }
}
