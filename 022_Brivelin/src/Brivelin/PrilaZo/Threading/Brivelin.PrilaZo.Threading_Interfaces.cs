/*
 * Declares the contracts for passing status ticks to UI listeners: a sink that takes many
 * listeners, a sink that takes one, and a provider of shared progress data, plus the tick delegate
 * and the thread states.
 */
namespace Brivelin.PrilaZo.Threading
{
  #region Brivelin.PrilaZo.Threading Namespace Interfaces

  using System.Windows.Forms;

  /// <summary>
  /// Summary description for IMultiListenerSink.
  /// </summary>
  public interface IMultiListenerSink
  {
    #region Methods

    /// <summary>
    /// Each listener is a Control paired with a StatusTickHandler, and RemoveListener takes the
    /// same pair that AddListener received.
    /// </summary>
    void AddListener(Control ownerForm, StatusTickHandler ownerDelegate);
    void RemoveListener(Control ownerForm, StatusTickHandler ownerDelegate);

    #endregion
  }

  public interface IProgressDataProvider
  {
    #region Properties

    SharedProgressData ProgressData { get; }

    #endregion
  }

  /// <summary>
  /// Summary description for ISingleListenerSink.
  /// </summary>
  public interface ISingleListenerSink
  {
    #region Methods

    void SetListener(Control ownerForm, StatusTickHandler ownerDelegate);
    void ClearListener();

    #endregion
  }

  #endregion

  #region Brivelin.PrilaZo.Threading Namespace Delegates

  public delegate void StatusTickHandler(StatusTickEventArgs args);

  #endregion

  #region Brivelin.PrilaZo.Threading Namespace Enums

  /// <summary>
  /// Unknown is the zero member, so it is the default of an unset field.
  /// </summary>
  public enum ThreadBaseState
  {
    Unknown
    , Running
    , Stopped
    , Occupied
    , Progress
    , Stopping
    , Working
    , Finished
  }

  #endregion
}
