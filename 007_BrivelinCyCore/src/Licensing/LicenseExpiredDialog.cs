/*
 * Lists every component whose license is missing and whose trial has expired, covering the
 * application itself and each plug-in, so the user can check entries. Continue saves the assembly
 * locations of the checked entries to one registry value, or removes that value when nothing is
 * checked. ReportPlugInsExpired is the static entry point: it tests the same condition and shows
 * the dialog modally over the MDI window only when at least one component matches. Buy online
 * starts the purchase address and closes the dialog.
 */
using System;
using System.Diagnostics;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;

namespace Brivelin.CyCore.Licensing
{
    public class LicenseExpiredDialog : CyDialog
    {
        #region Members

        public const string RemoveExpiredPlugInsKey = "RemoveExpiredPlugIns";

        private System.Windows.Forms.Label lblTrialDays;
        private LicenseComponentListBox lstLicenseComponents;
        private System.Windows.Forms.Button btnBuyOnLine;
        private System.Windows.Forms.Button btnContinue;
        private System.ComponentModel.Container components = null;

        #endregion Members

        #region CrC

        /// <summary>
        /// Default constructor.
        /// </summary>
        public LicenseExpiredDialog() : base(DialogCreateFlags.HelpButton)
        {
            // InitializeComponent creates the controls, so it must run before the button text and
            // initial focus are set.
            InitializeComponent();
            btnBuyOnLine.Text = VersionResources.LicenseBuyOnlineText;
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

        /// <summary>
        /// The list is rebuilt on every initialization, and it is cleared first so entries are
        /// never duplicated. Because of the &amp;&amp; short-circuit, TrialExpired is evaluated
        /// only for unlicensed components. In TA that getter can also zero the global trial days.
        /// </summary>
        protected override void OnInitDialog(object sender, CyInitDialogEventArgs e)
        {
            base.OnInitDialog(sender, e);
            
            lstLicenseComponents.Items.Clear();
            
            ILicenseComponent app = Application.a_;
            if(app != null)
            {
                if(!app.IsLicensed && app.TrialExpired)
                {
                    // The application entry wraps the component itself, while plug-in entries wrap
                    // their PlugInData.
                    int index = lstLicenseComponents.Items.Add(new LicenseComponentListBoxItem(Application.a_));
                }
            }
            
            foreach(PlugInData id in Brivelin.CyCore.PlugIn.DalraVelHost.PlugIns)
            {
                ILicenseComponent lic = id.PlugIn as ILicenseComponent;
                if(lic != null)
                {
                    if(!lic.IsLicensed && lic.TrialExpired)
                    {
                        int index = lstLicenseComponents.Items.Add(new LicenseComponentListBoxItem(id));
                    }
                }
            }                       
        }
        
        /// <summary>
        /// A failure to start the process is logged. The dialog closes whether or not the start
        /// succeeded.
        /// </summary>
        private void OnBuyOnLine(object sender, System.EventArgs e)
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
            this.Close();
        }
        
        /// <summary>
        /// The checked locations are joined with ';', added only between entries; for example, two
        /// checked plug-ins give "C:\p\a.dll;C:\p\b.dll". Unchecked items and components whose type
        /// yields no assembly are skipped.
        /// </summary>
        private void OnContinue(object sender, System.EventArgs e)
        {
            StringBuilder locationsBuilder = new StringBuilder();
            
            foreach(object o in lstLicenseComponents.Items)
            {
                LicenseComponentListBoxItem item = o as LicenseComponentListBoxItem;
                if(item != null)
                {
                    if(item.ItemChecked)
                    {
                        Assembly asm = Assembly.GetAssembly(item.LicenseComponent.GetType());
                        if(asm != null)
                        {
                            if(locationsBuilder.Length > 0)
                            {
                                locationsBuilder.Append(';');
                            }
                            
                            locationsBuilder.Append(asm.Location);
                        }
                    }
                }
            }
            
            if(locationsBuilder.Length > 0)
            {
                RegistryAccess.SetStringRegistryValue(A.UA.L(125122), locationsBuilder.ToString());
            }
            else
            {
                // With nothing checked, the registry value is removed so an earlier selection is
                // not carried over.
                RegistryAccess.RemoveRegistryKey(A.UA.L(125122));
            }
            
            this.Close();
        }
        
        #endregion Messages
        
        #region Helpers

        /// <summary>
        /// Shows the dialog when the application or one of the plug-ins is not
        /// licensed and its trial has expired.
        /// </summary>
        public static void ReportPlugInsExpired()
        {            
            // The plug-in scan stops at the first expired plug-in. The application is checked
            // afterwards, but only when InitSevlock for its ID returns 0 or more.
            bool expiredItems = false;
            foreach(PlugInData pid in Brivelin.CyCore.PlugIn.DalraVelHost.PlugIns)
            {
                ILicenseComponent ic = pid.PlugIn as ILicenseComponent;
                if(ic != null)
                {
                    if(!ic.IsLicensed && ic.TrialExpired)
                    {
                        expiredItems = true;
                        break;
                    }
                }
            }
            
            ILicenseComponent app = Application.a_;
            
            if(app != null && SevLockHelper.InitSevlock(app.ApplicationID) >= 0)
            {
                if(!app.IsLicensed && app.TrialExpired)
                {
                    expiredItems = true;
                }
            }
            
            if(expiredItems)
            {
                // The dialog result is not used; ShowDialog only blocks until the user closes the
                // dialog.
                DialogResult res = new LicenseExpiredDialog().ShowDialog(Application.MDIWindow);
                
            }
        }
        
        /// <summary>
        /// Each SetChildIndex(…, 0) moves a control to the front of the z-order, so the last one
        /// called, btnContinue, ends up in front.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LicenseExpiredDialog));
            this.lstLicenseComponents = new Brivelin.CyCore.Licensing.LicenseComponentListBox();
            this.btnBuyOnLine = new System.Windows.Forms.Button();
            this.lblTrialDays = new System.Windows.Forms.Label();
            this.btnContinue = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lstLicenseComponents
            // 
            this.lstLicenseComponents.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.lstLicenseComponents.FormattingEnabled = true;
            resources.ApplyResources(this.lstLicenseComponents, A.UA.L(125163));
            this.lstLicenseComponents.Name = A.UA.L(125163);
            this.lstLicenseComponents.ShowCheckBoxes = true;
            // 
            // btnBuyOnLine
            // 
            resources.ApplyResources(this.btnBuyOnLine, A.UA.L(124757));
            this.btnBuyOnLine.Name = A.UA.L(124757);
            this.btnBuyOnLine.UseVisualStyleBackColor = true;
            this.btnBuyOnLine.Click += new System.EventHandler(this.OnBuyOnLine);
            // 
            // lblTrialDays
            // 
            resources.ApplyResources(this.lblTrialDays, A.UA.L(124782));
            this.lblTrialDays.Name = A.UA.L(124782);
            // 
            // btnContinue
            // 
            resources.ApplyResources(this.btnContinue, A.UA.L(125210));
            this.btnContinue.Name = A.UA.L(125210);
            this.btnContinue.UseVisualStyleBackColor = true;
            this.btnContinue.Click += new System.EventHandler(this.OnContinue);
            // 
            // LicenseExpiredDialog
            // 
            resources.ApplyResources(this, A.UA.L(7918));
            this.Controls.Add(this.btnContinue);
            this.Controls.Add(this.lblTrialDays);
            this.Controls.Add(this.btnBuyOnLine);
            this.Controls.Add(this.lstLicenseComponents);
            this.Name = A.UA.L(125245);
            this.ShowInTaskbar = true;
            this.Controls.SetChildIndex(this.lstLicenseComponents, 0);
            this.Controls.SetChildIndex(this.btnBuyOnLine, 0);
            this.Controls.SetChildIndex(this.lblTrialDays, 0);
            this.Controls.SetChildIndex(this.btnContinue, 0);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion Helpers

    }
}
