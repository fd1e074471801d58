/*
 * Declares event-handler delegates for dialog and property-definition events, each taking a sender
 * and typed arguments.
 */
namespace Brivelin.PrilaZo.Windows.Forms
{
  #region Brivelin.PrilaZo.Windows.Forms Namespace Delegates

  public delegate void DialogEventHandler(object sender, DialogEventArgs eventArgs);
  public delegate void PropertyDefinitionEventHandler(object sender, PropertyDefinitionEventArgs e);

  #endregion
}
