namespace Brivelin.CyCore.Graphics3D
{
  /// <summary>
  /// PropertyPage for the ViewPointProperties of BViewPoint
  /// </summary>
  public partial class ViewPointPropertiesPage
  {
    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      // Designer components are released only on an explicit dispose, not when called from a
      // finalizer.
      if( disposing )
      {
        if(components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }
  }
}
