/*
 * Enumerates component kinds: the application, plug-ins, tools and several kinds of data.
 */
namespace Brivelin.PrilaZo.Update
{
  #region Brivelin.PrilaZo.Update Namespace Enums

  public enum ComponentType
  {
    Application
    , PlugIn
    , Tool
    , AppData
    , CatalogData
    , DatabaseData
  }

  #endregion
}
