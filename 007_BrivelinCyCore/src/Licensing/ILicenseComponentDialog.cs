namespace Brivelin.CyCore.Licensing
{
	/// <summary>
	/// Summary description for ILicenseComponentDialog.
	/// </summary>
	public interface ILicenseComponentDialog
	{
		/// <summary>
		/// Tells whether the license dialog should be shown or disabled for this component.
		/// </summary>
		bool ShowLicense{get;}
		bool DisabledLicense{get;}
    }
}
