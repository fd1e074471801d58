/*
 * Shows the trial state for a fixed application ID with a 10-day trial. The constructor reads the
 * button and label texts from VersionResources between ReadOpen and ReadClose. OnInitDialog
 * initializes the lock through InitSevLock, switches between the Continue and Request reset
 * buttons, fills in the days-left text and rotates a banner image whose next index is kept in the
 * registry. Selecting a license file initializes the lock again, reads the key file, shows a
 * message and closes the dialog. InitSevLock marks the trial expired when StartUp returns 7 or
 * when the used days exceed the trial length.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Win32;

namespace Brivelin.CyCore.Licensing
{
    /// <summary>
    /// Presents the state of the trial period and offers to buy online, to load
    /// a license file or to continue.
    /// </summary>
    public class TrialLicenseDialog : CyDialog
    {
        #region Members

        private Label lblTrialDays;
		private PictureBox pbLogo;
        private Button btnBuyOnLine;
        private System.Windows.Forms.Button btnSelectLicense;
        private System.Windows.Forms.Button btnRequestReset;
        private System.Windows.Forms.Button btnContinue;
        private readonly System.ComponentModel.Container components = null;

        private readonly string selectLicenseText;
        private readonly string continueText;
        private readonly string requestResetText;
        private readonly string daysLeftFormat;
        private readonly string oneDayLeftText;
        private readonly string lastDayText;
        private readonly string expiredText;

        private const string BannerIndexKey = "BannerIndex";
        private const string TrialAppName = "AmadeoCAD2008Trial";
        /// <summary>
        /// This single value serves both as the trial length passed to InitSevLock and as the base
        /// of the days-left calculation.
        /// </summary>
        private const int TrialDays = 10;

        #endregion Members

        #region CrC

        /// <summary>
        /// Default constructor.
        /// </summary>
        public TrialLicenseDialog() : base(DialogCreateFlags.HelpButton)
		{
			// The designer controls must exist before their texts are set below.
			InitializeComponent();  

            // Every ReadValue call must fall between ReadOpen and ReadClose. A missing value
            // becomes string.Empty, which leaves that button or label blank.
            VersionResources.ReadOpen();
            
            selectLicenseText = VersionResources.ReadValue<string>(A.UA.L(124922), string.Empty);
            continueText      = VersionResources.ReadValue<string>(A.UA.L(124961), string.Empty);
            requestResetText  = VersionResources.ReadValue<string>(A.UA.L(124990), string.Empty);
            daysLeftFormat    = VersionResources.ReadValue<string>(A.UA.L(125021), string.Empty);
            oneDayLeftText    = VersionResources.ReadValue<string>(A.UA.L(125058), string.Empty);
            lastDayText       = VersionResources.ReadValue<string>(A.UA.L(125089), string.Empty);
            expiredText       = VersionResources.ReadValue<string>(A.UA.L(74337), string.Empty);
            
            VersionResources.ReadClose();

            // The buy text comes from a VersionResources property, not from a ReadValue call.
            btnBuyOnLine.Text = VersionResources.LicenseBuyOnlineText;

            btnSelectLicense.Text      = selectLicenseText;
            btnRequestReset.Text       = requestResetText;
            btnContinue.Text           = continueText;

            initiallyFocusedControl = btnBuyOnLine;
        }

        /// <summary>
        /// Override.
        /// </summary>
        protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
            base.Dispose( disposing );
        }
        
        #endregion CrC

        #region Messages

        protected override void OnInitDialog(object sender, CyInitDialogEventArgs e)
        {
            base.OnInitDialog(sender, e);

            // Button visibility changes only when InitSevLock returns true, meaning StartUp
            // returned 1. Otherwise the designer defaults remain.
            if (InitSevLock(A.UA.L(124386), TrialDays))
            {
                if (SevLockApi.HasExpired() != 0)
                {
                    btnRequestReset.Visible = true;
                    btnContinue.Visible = false;                    
                }
                else
                {
                    btnRequestReset.Visible = false;
                    btnContinue.Visible     = true;
                }
            }
            
            // HasExpired is queried again whatever InitSevLock returned. For example, 8 days used
            // gives 2 and the format text, 9 gives the one-day text, and 10 gives the last-day
            // text.
            if (SevLockApi.HasExpired() == 0)
            {
                int daysLeft = TrialDays - SevLockApi.DaysUsed();
                if (daysLeft == 0)
                {
                    lblTrialDays.Text = lastDayText;
                }
                else if (daysLeft == 1)
                {
                    lblTrialDays.Text = oneDayLeftText;
                }
                else
                {
                   lblTrialDays.Text = string.Format(daysLeftFormat, daysLeft);
                }
			}
			else
			{
                lblTrialDays.Text = expiredText;
			}

            // the banners are shown in turn, the next index is kept in the registry
            string root        = Path.Combine(System.Windows.Forms.Application.StartupPath, A.UA.L(124423));

            // The stored index defaults to 1. If the banner for that index is missing, rotation
            // restarts at 1; when a banner is found, the next index is stored. For example, a
            // stored 3 with no banner 3 shows banner 1 and stores 2. If banner 1 is missing as
            // well, the registry is left unchanged and the default logo is shown.
            int    exist       = RegistryAccess.GetIntRegistryValue(A.UA.L(124436), 1);
            string ban         = Path.Combine(root, string.Format(A.UA.L(124459), exist));
			
            if (!File.Exists(ban)) 
            {
                exist = 1;
                ban = Path.Combine(root, string.Format(A.UA.L(124459), exist));
            }
            
            if (File.Exists(ban))
            {
                exist++;
                RegistryAccess.SetIntRegistryValue(A.UA.L(124436), exist);
                try
                {
                    // The index has already been advanced, so a banner that fails to load is
                    // skipped next time while the default logo is shown now.
                    pbLogo.Image = Image.FromFile(ban);
                }
				catch(Exception ex)
				{
                    Logging.Log(this, A.UA.L(124492), ex, LoggingType.Error);
					pbLogo.Image = VersionResources.AboutPageLogo;
				}
            }
            else
            {
                pbLogo.Image = VersionResources.AboutPageLogo;
            }
        }

        /// <summary>
        /// Opens the buy online address in the browser.
        /// </summary>
        /// <param name="sender">
        /// A <see cref="System.Object"/>
        /// </param>
        /// <param name="e">
        /// A <see cref="System.EventArgs"/>
        /// </param>
        private void OnBuyOnline(object sender, System.EventArgs e)
        {
            try
            {
                Process process = new Process();

                process.StartInfo.FileName = VersionResources.LicenseBuyOnlineURL;
                bool started = process.Start();	
            }
            catch (Exception ex)
            {
                Logging.Log(this, A.UA.L(124517), ex, LoggingType.Error);
            }
        }

        /// <summary>
        /// Cancelling the file dialog leaves this dialog open. After a file is chosen, the dialog
        /// closes whatever the result.
        /// </summary>
        private void OnSelectLicenseFile(object sender, System.EventArgs e)
        {
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter         = ResourceHelper.GetString(A.UA.L(70671));
            dlg.Title          = btnSelectLicense.Text;

            if (dlg.ShowDialog(this) == DialogResult.OK)
            {
                // The return value is ignored; the call prepares the lock before ReadKeyFile.
                bool valid = InitSevLock(A.UA.L(124386), TrialDays);
                int errorCode = SevLockApi.ReadKeyFile(dlg.FileName, 0);
                
                // A non-zero code and a zero code show different resource messages with different
                // icons.
                if (errorCode != 0)
                {
                    DialogResult res = MessageBox.Show(ResourceHelper.GetString(A.UA.L(70712)), dlg.Title, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                else
                {
                    MessageBox.Show(ResourceHelper.GetString(A.UA.L(70636)), dlg.Title, MessageBoxButtons.OK, MessageBoxIcon.Error);                    
                }                
                this.Close();
            }
        }
        
        /// <summary>
        /// Closes the dialog.
        /// </summary>
        /// <param name="sender">
        /// A <see cref="System.Object"/>
        /// </param>
        /// <param name="e">
        /// A <see cref="System.EventArgs"/>
        /// </param>
        private void OnContinue(object sender, System.EventArgs e)
        {
            this.Close();
        }
        
        /// <summary>
        /// Request reset only closes the dialog, just as Continue does.
        /// </summary>
        private void OnRequestReset(object sender, System.EventArgs e)
        {
            this.Close();
        }
                
        #endregion Messages

        #region Helpers

        /// <summary>
        /// Initializes the sevlock access for the given application and marks the
        /// trial as expired when it does not exist or its days are used up.
        /// </summary>
        /// <param name="appName">
        /// A <see cref="System.String"/>
        /// </param>
        /// <param name="trialDays">
        /// A <see cref="System.Int32"/>
        /// </param>
        /// <returns>
        /// A <see cref="System.Boolean"/>
        /// </returns>
        private static bool InitSevLock(string appName, int trialDays)
        {
            // Init takes three values decrypted from resources, and its result is ignored.
            int hw = SevLockApi.Init(CryptoHelper.DecryptString(A.UA.L(124554)),
                                     CryptoHelper.DecryptString(A.UA.L(124619)),
                                     CryptoHelper.DecryptString(A.UA.L(124668)));
            int res = SevLockApi.StartUp(appName);
            // A StartUp result of 7 marks the trial expired.
            if (res == 7)
            {
                SevLockApi.SetExpired(1);
            }
            // The trial is marked expired only when the used days exceed the trial length. With 10
            // days, 11 used gives −1 and expires, while exactly 10 used does not expire here.
            if (trialDays - SevLockApi.DaysUsed() < 0)
            {
				int hm = SevLockApi.SetExpired(1);		
            }

            // Only a StartUp result of 1 counts as success. A result of 7 therefore returns false
            // even though it marks the trial expired.
            return res == 1;
        }
                 
        /// <summary>
        /// BeginInit and EndInit on the PictureBox bracket its property settings so they are
        /// applied together.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrialLicenseDialog));
            this.btnBuyOnLine = new System.Windows.Forms.Button();
            this.lblTrialDays = new System.Windows.Forms.Label();
            this.btnSelectLicense = new System.Windows.Forms.Button();
            this.pbLogo = new System.Windows.Forms.PictureBox();
            this.btnRequestReset = new System.Windows.Forms.Button();
            this.btnContinue = new System.Windows.Forms.Button();
           ((System.ComponentModel.ISupportInitialize)(this.pbLogo)).BeginInit();
            this.SuspendLayout();
            // 
            // btnBuyOnLine
            // 
            resources.ApplyResources(this.btnBuyOnLine, A.UA.L(124757));
            this.btnBuyOnLine.Name = A.UA.L(124757);
            this.btnBuyOnLine.UseVisualStyleBackColor = true;
            this.btnBuyOnLine.Click += new System.EventHandler(this.OnBuyOnline);
            // 
            // lblTrialDays
            // 
            resources.ApplyResources(this.lblTrialDays, A.UA.L(124782));
            this.lblTrialDays.Name = A.UA.L(124782);
            // 
            // btnSelectLicense
            // 
            resources.ApplyResources(this.btnSelectLicense, A.UA.L(124797));
            this.btnSelectLicense.Name = A.UA.L(124797);
            this.btnSelectLicense.UseVisualStyleBackColor = true;
            this.btnSelectLicense.Click += new System.EventHandler(this.OnSelectLicenseFile);
            // 
            // pbLogo
            // 
            resources.ApplyResources(this.pbLogo, A.UA.L(124826));
            this.pbLogo.Name = A.UA.L(124826);
            this.pbLogo.TabStop = false;
            // 
            // btnRequestReset
            // 
            resources.ApplyResources(this.btnRequestReset, A.UA.L(124845));
            this.btnRequestReset.Name = A.UA.L(124845);
            this.btnRequestReset.UseVisualStyleBackColor = true;
            this.btnRequestReset.Click += new System.EventHandler(this.OnRequestReset);
            // 
            // btnContinue
            // 
            resources.ApplyResources(this.btnContinue, A.UA.L(124866));
            this.btnContinue.Name = A.UA.L(124866);
            this.btnContinue.UseVisualStyleBackColor = true;
            this.btnContinue.Click += new System.EventHandler(this.OnContinue);
            // 
            // TrialLicenseDialog
            // 
            resources.ApplyResources(this, A.UA.L(7918));
            this.Controls.Add(this.btnContinue);
            this.Controls.Add(this.btnRequestReset);
            this.Controls.Add(this.pbLogo);
            this.Controls.Add(this.btnSelectLicense);
            this.Controls.Add(this.lblTrialDays);
            this.Controls.Add(this.btnBuyOnLine);
            this.Name = A.UA.L(124885);
            this.ShowInTaskbar = true;
            this.Controls.SetChildIndex(this.btnBuyOnLine, 0);
            this.Controls.SetChildIndex(this.lblTrialDays, 0);
            this.Controls.SetChildIndex(this.btnSelectLicense, 0);
            this.Controls.SetChildIndex(this.pbLogo, 0);
            this.Controls.SetChildIndex(this.btnRequestReset, 0);
            this.Controls.SetChildIndex(this.btnContinue, 0);
           ((System.ComponentModel.ISupportInitialize)(this.pbLogo)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion Helpers
    }

}
