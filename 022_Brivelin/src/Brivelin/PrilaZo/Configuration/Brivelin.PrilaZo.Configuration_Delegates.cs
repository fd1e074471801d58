/*
 * Declares the event-handler delegates of the configuration types; each takes the sender and an
 * event-args type that matches its kind of configuration object.
 */
namespace Brivelin.PrilaZo.Configuration
{
  #region Brivelin.PrilaZo.Configuration Namespace Delegates

  public delegate void CyConfigBaseEventHandler(object sender, CyConfigBaseEventArgs e);
  public delegate void CyConfigCategoryEventHandler(object sender, CyConfigCategoryEventArgs e);
  public delegate void CyConfigEventHandler(object sender, CyConfigEventArgs e);
  public delegate void CyConfigOptionEventHandler(object sender, CyConfigOptionEventArgs e);

  #endregion
}
