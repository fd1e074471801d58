/*
 * Declares the contracts for configuration objects: change tracking with a Changed event, category
 * naming by CyConfigCategoryType, and conversion of values to and from a string.
 */
namespace Brivelin.PrilaZo.Configuration
{
  #region Brivelin.PrilaZo.Configuration Namespace Interfaces


  /// <summary>
  /// OnChanged is public, so outside code can raise Changed through this interface.
  /// </summary>
  public interface ICyConfigBaseServices
  {
    #region Events

    event CyConfigBaseEventHandler Changed;

    #endregion

    #region Properties

    bool HasChanges { get; set; }

    #endregion

    #region Methods

    void AcceptChanges();
    void OnChanged(object sender, CyConfigBaseEventArgs e);
    void ResetChanged();

    #endregion
  }

  public interface ICyConfigCategoryProvider
  {
    #region Methods

    string GetCategoryName(CyConfigCategoryType type);

    #endregion
  }

  public interface ICyConfigValueProvider
  {
    #region Methods

    void InitializeWithString(string valueString);
    string ValuesToString();

    #endregion
  }

  #endregion
}
