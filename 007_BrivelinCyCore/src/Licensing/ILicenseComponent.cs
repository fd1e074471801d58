namespace Brivelin.CyCore.Licensing
{
	
	/// <summary>
	/// Summary description for ILicenseComponent.
	/// </summary>
	public interface ILicenseComponent
	{
		/// <summary>
		/// Licensing state of one component, looked up by ApplicationID.
		/// </summary>
		string ApplicationID{get;}
		bool IsLicensed{get;}
		bool TrialExpired{get;}
		/// <summary>
		/// Number of trial days left, read together with TrialExpired.
		/// </summary>
		int TrialDaysLeft{get;}
		/// <summary>
		/// Returns a result code; LastErrorCode keeps the code of the last failure.
		/// </summary>
		int ReadLicenseFile(string path);
		int LastErrorCode{get;}
    }
}
