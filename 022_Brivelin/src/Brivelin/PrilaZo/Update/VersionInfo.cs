using System;

namespace Brivelin.PrilaZo.Update {
	/// <summary>
	/// Summary description for VersionInfo.
	/// </summary>
	public class VersionInfo {
	    private static readonly char c_versionSeparator = '.';
		
		public VersionInfo(String versionString) {
			Parse(versionString);
		}
		
		public VersionInfo(VersionInfo source) {
			m_nVersionHigh	= source.m_nVersionHigh;
			m_nVersionLow	= source.m_nVersionLow;
			m_nReleaseID	= source.m_nReleaseID;
			m_nBuildID		= source.m_nBuildID;
		}
		
		#region Properties
		
		public int VersionHigh {
			get { return m_nVersionHigh; }
		}

		public int VersionLow {
			get { return m_nVersionLow; }
		}

		public int ReleaseID {
			get { return m_nReleaseID; }
		}

		public int BuildID {
			get { return m_nBuildID; }
		}
		#endregion
		
		#region Public Methods
		/// <summary>
		/// Null or empty input throws; parts after the fourth are ignored.
		/// </summary>
		public void Parse(string versionString) {
		    if (string.IsNullOrEmpty(versionString)) {
				throw new BaseInvalidOperationException("Version string must be specified.");
		    }

		    string[] versionParts = versionString.Split(new char[] { c_versionSeparator });

			// Split always returns at least one element, so the first part is always parsed. A
			// part that is not a valid integer, such as "" in "1..2", makes Convert.ToInt32 throw
			// after the earlier parts are already assigned.
			if (versionParts.Length >= 1)	m_nVersionHigh	= Convert.ToInt32(versionParts[0]);
			else							m_nVersionHigh	= 0;
			
			if (versionParts.Length >= 2)	m_nVersionLow	= Convert.ToInt32(versionParts[1]);
			else							m_nVersionLow	= 0;
			
			if (versionParts.Length >= 3)	m_nReleaseID	= Convert.ToInt32(versionParts[2]);
			else							m_nReleaseID	= 0;

			if (versionParts.Length >= 4)	m_nBuildID		= Convert.ToInt32(versionParts[3]);
			else							m_nBuildID		= 0;
		}
		#endregion
		
		#region Object Overrides
		/// <summary>
		/// The casts to object keep the reference checks from calling this operator again; two
		/// nulls are equal, one null is not.
		/// </summary>
		public static bool operator==(VersionInfo info1, VersionInfo info2) {
			if ((object)info1 == (object)info2) return true;
			if ((object)info1 == null || (object)info2 == null) return false;
			
			return info1.Equals(info2);
		}
	
		public static bool operator!=(VersionInfo info1, VersionInfo info2) {
			return !(info1 == info2);
		}
		
		public override bool Equals(object obj) {
			if (obj == null) return false;
			VersionInfo other = obj as VersionInfo;
			if (other == null) return false;
			return (other.m_nVersionHigh == m_nVersionHigh &&
				other.m_nVersionLow == m_nVersionLow &&
				other.m_nReleaseID == m_nReleaseID &&
				other.m_nBuildID == m_nBuildID);
		}
		
		public override int GetHashCode() {
			return m_nVersionHigh.GetHashCode() ^
				m_nVersionLow.GetHashCode() ^
				m_nReleaseID.GetHashCode() ^ 
				m_nBuildID.GetHashCode();
		}
	
		public override string ToString() {
			return $"{m_nVersionHigh}{c_versionSeparator}{m_nVersionLow}{c_versionSeparator}{m_nReleaseID}{c_versionSeparator}{m_nBuildID}";
		}
		#endregion
		
		private int m_nVersionHigh;
		private int m_nVersionLow;
		private int m_nReleaseID;
		private int m_nBuildID;
	}
}
