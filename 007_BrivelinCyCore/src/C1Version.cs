using System;
using System.Resources;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Licensing;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using CySpecialEdition = Brivelin.CyCore.EditionInfo;

namespace Brivelin.CyCore {
	/// <summary>
	/// Zuständig für alle Versionsbezogenen Infos
	/// </summary>
	public sealed class C1Version {
		#region Properties

		public bool BaseModulIsExpired {
			get {
                try {
                    // A viewer never counts as expired, whatever the licence component reports.
                    if (IsViewer) return false;

                    ILicenseComponent licenseComponent = Application.a_;
                    // Expired only when unlicensed and the trial has run out; a licensed component
                    // is never expired even if its trial flag is set.
                    if (licenseComponent.IsLicensed == false && licenseComponent.TrialExpired) {
                        return true;
                    }

                    return false;
                } catch (Exception ex) {
                    Logging.Log(this, ex.Message, LoggingType.Information);
                    return true;
                }
			}
		}

        public bool BaseModulIsLicensed {
            get {
                ILicenseComponent licenseComponent = Application.a_;
                // A missing licence component counts as licensed; only a present, unlicensed
                // component returns false.
                if (licenseComponent != null && !licenseComponent.IsLicensed) {
                    return false;
                }
                return true;
            }
        }

		/// <summary>
		/// Kopierschutz vorhanden
		/// </summary>
		public bool IsEnev {
			get { return m_bIsEnev; }
			set { m_bIsEnev = value; }
		}

		/// <summary>
		/// [0] - Demozeit verstrichen
		/// Zeit = Test.Zeit - akt.Zeit;
		/// </summary>
		public int TrialDaysLeft {
			get { return m_iTrialDaysLeft; }
			set { m_iTrialDaysLeft = value; }
		}

		/// <summary>
		/// Hardlock vorhanden
		/// </summary>
		public bool WithHardlock {
			get { return m_bHardlockpresent; }
		}

		/// <summary>
		/// Name der Firma, die die Software lizensiert hat
		/// </summary>
		public String LicenceCompany {
			get {
				// The student flag overrides any stored company name.
				if (isStudent) {
					return ResourceHelper.GetString("LicenceCompanyStudent");
				}
				return m_sCompany;
			}
			set { m_sCompany = value; }
		}

		/// <summary>
		/// Gets or sets the licencekey.
		/// </summary>
		/// <value>The licencekey.</value>
		public String Licencekey {
			get { return m_sLicenseKey; }
			set { m_sLicenseKey = value; }
		}

		/// <summary>
		/// Nummer des Lizensierten Nutzers
		/// </summary>
		public String LicenceNumber {
			get { return m_sLicenceNumber; }
			set { m_sLicenceNumber = value; }
		}

		/// <summary>
		/// Sets a value indicating whether the system is running in demo mode.
		/// </summary>
		/// <value><c>true</c> if demo; otherwise, <c>false</c>.</value>
		public bool Demo {
			set { m_bDemo = value; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether this instance is viewer.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is viewer; otherwise, <c>false</c>.
		/// </value>
		public bool IsViewer {
			get { return m_bIsViewer; }
			// Switching to viewer clears demo mode; switching back does not restore it.
			set {
				m_bIsViewer = value;
				if (value) {
					m_bDemo = false;
				}
			}
		}

		/// <summary>
		/// Am laufen des der Testzeit?
		/// </summary>
		public bool IsDemoActive {
			// Needs at least one day left, so with demo on and zero days left this is false and
			// IsDemoExpired is true.
			get { return m_bDemo && m_iTrialDaysLeft > 0; }
		}

		/// <summary>
		/// Demo-Mode?
		/// </summary>
		public bool IsDemo {
			get { return m_bDemo; }
		}

		/// <summary>
		/// Demo lief ab
		/// </summary>
		public bool IsDemoExpired {
			// Any count below one, including negatives, counts as expired while in demo mode.
			get { return m_bDemo && m_iTrialDaysLeft < 1; }
		}


		/// <summary>
		/// Special Edition Name
		/// </summary>
		public string SpecialEditionName {
			get { return CySpecialEdition.Name; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether this instance is student.
		/// </summary>
		/// <value><c>true</c> if this instance is student; otherwise, <c>false</c>.</value>
		public bool Student {
			get { return isStudent; }
			set { isStudent = value; }
		}

		/// <summary>
		/// Gets or sets the licence seller.
		/// </summary>
		/// <value>The licence seller.</value>
		public string LicenceSeller {
			get { return m_Seller; }
			set { m_Seller = value; }
		}

		#endregion

		#region Construct

		/// <summary>
		/// CyVersion constructor
		/// </summary>
		public C1Version() {
			// The hardlock flag is always false here; nothing else in this class sets it.
			try {
				m_bHardlockpresent = false;
			} catch {
				m_bHardlockpresent = false;
			}
		}

		#endregion

		#region Member

		private bool m_bHardlockpresent;

		private bool m_bIsEnev = false;
		private String m_sCompany = String.Empty;
		private String m_sLicenseKey = String.Empty;
		private String m_sLicenceNumber = String.Empty;
		/// <summary>
		/// Starts in demo mode with zero days left, so a fresh instance reports IsDemoExpired until
		/// TrialDaysLeft is set.
		/// </summary>
		private bool m_bDemo = true;
		private int m_iTrialDaysLeft = 0;
		private bool m_bIsViewer = false;
		private bool isStudent = false;
		#endregion

		// Seller of the Software
		private string m_Seller = string.Empty;
	}
}
