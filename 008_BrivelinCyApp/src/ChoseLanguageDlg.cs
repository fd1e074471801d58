namespace Brivelin.CyApp
{
  using System;
  using System.Collections.Generic;
  using System.IO;
  using System.Windows.Forms;
  using System.Globalization;
  using System.Threading;
  using System.Resources;
  using System.ComponentModel;
  using System.Diagnostics.CodeAnalysis;
  using Infragistics.Win.UltraWinStatusBar;

  /// <summary>
  /// Summary description for ChoseLanguageDlg.
  /// </summary>
  public partial class ChoseLanguageDlg : Form
  {
    /// <summary>
    /// Builds the controls only; the language list is filled when the form loads, not here.
    /// </summary>
    public ChoseLanguageDlg()
    {
      this.Create();
    }

    // Gets if new cultures are automatically detected and enabled.
    // True indicates disabled and takes precedence over False.
    internal bool DoNotDetectCultureAutomatically
    {
      // Reads the check box directly, so the value is only meaningful while the dialog's controls
      // still exist.
      get { return this.chkboxDoNotDetectCultureAutomatically.Checked; }
    }

    // DATA MEMBERS.

    // List of cultures contained in the combo.
    internal CultureInfo culture;
    /// <summary>
    /// Kept parallel to the combo items: entry i is the culture shown at combo index i, and both
    /// are only appended together.
    /// </summary>
    List<CultureInfo> cultures = new List<CultureInfo>();

    // Determines available cultures.
    private void OnFormLoad(object sender, EventArgs ea)
    {
      try
      {
        this.lstboxLanguages.Items.Clear();

        // Falls back to the thread's UI culture when the registry holds no value, so an unset
        // registry still preselects the running language.
        string currentCulture = Thread.CurrentThread.CurrentUICulture.Name;
        currentCulture = Brivelin.PrilaZo.Win32.RegistryAccess.GetStringRegistryValue(RegistryString, currentCulture);

        CultureInfo[] specificCultures = CultureInfo.GetCultures(CultureTypes.SpecificCultures);

        // Each subdirectory of the executable's folder is treated as a satellite resource folder
        // whose name must equal a culture name, for example "de" or "fr-FR".
        List<string> resources = new List<string>(Directory.GetDirectories(Path.GetDirectoryName(Application.ExecutablePath)));

        for (int i = 0; i < resources.Count; i++)
          resources[i] = Path.GetFileName(resources[i]);

        // Inserted at the front so the constant is always a candidate even when no folder of that
        // name exists.
        if (!resources.Contains(c_learnLanguage))
          resources.Insert(0, c_learnLanguage);

        // Stays 0 when no listed culture matches the current one, so the first entry is then
        // selected.
        int index = 0;
        for (int cultureIndex = 0; cultureIndex < specificCultures.Length; cultureIndex++)
        {
          // only show specifc cultures for which satellite dll 
          // folders exist under the CySystem folder
          foreach (string aspect in resources)
          {
            // An exact match on the specific culture wins; the loop breaks so the same specific
            // culture is not also added through its parent.
            if (Path.GetFileName(aspect) == specificCultures[cultureIndex].Name)
            {
              string choice = string.Format(c_cultureFormat,
                specificCultures[cultureIndex].Name,
                specificCultures[cultureIndex].DisplayName);
              int pos = this.lstboxLanguages.Items.Add(choice);
              cultures.Add(specificCultures[cultureIndex]);
              // Items.Count - 1 is the position just added; pos holds the same value.
              if (specificCultures[cultureIndex].Name == currentCulture)
              {
                index = this.lstboxLanguages.Items.Count - 1;
              }
              break; // so that neutral cultures don't override the current culture if specified.
            }
            else if (specificCultures[cultureIndex].Parent != null && !resources.Contains(specificCultures[cultureIndex].Name))
            {
              // could be neutral culture if the current matches the parent
              if (Path.GetFileName(aspect) == specificCultures[cultureIndex].Parent.Name)
              {
                // A folder named after the parent (neutral) culture adds the parent instead.
                // Several specific cultures share one parent, so the neutral entry is added only
                // once.
                if (!cultures.Contains(specificCultures[cultureIndex].Parent))
                {
                  string choice = string.Format(c_cultureFormat,
                    specificCultures[cultureIndex].Parent.Name,
                      specificCultures[cultureIndex].Parent.DisplayName);
                  this.lstboxLanguages.Items.Add(choice);
                  cultures.Add(specificCultures[cultureIndex].Parent);
                }
                // Compares the specific culture's name, so a current culture such as "de-AT"
                // selects the neutral "de" entry it fell back to.
                if (specificCultures[cultureIndex].Name == currentCulture)
                {
                  index = cultures.IndexOf(specificCultures[cultureIndex].Parent);
                }
                break; // so that neutral cultures don't override the current culture if specified.
              }
            }
          }
        }
        // With an empty list, culture stays null and no selection is made.
        if (this.lstboxLanguages.Items.Count > 0)
        {
          this.lstboxLanguages.SelectedIndex = index;
          culture = cultures[index];
        }

        // if there is only one language available, there's nothing to choose
        if (this.lstboxLanguages.Items.Count < 2)
        {
          // Abort tells the caller no choice was offered, as distinct from OK from the button.
          this.DialogResult = DialogResult.Abort;
          this.Close();
        }
      }
      catch
      {
        // Any failure while enumerating folders or cultures closes the dialog without setting
        // DialogResult.
        this.Close();
      }
    }

    private void OnListBoxSelectionChanged(object sender, EventArgs ea)
    {
      try
      {
        if (this.lstboxLanguages.SelectedIndex >= 0)
        {
          // Guards against the combo and the cultures list getting out of step; the selection is
          // then ignored and culture keeps its prior value.
          if (this.lstboxLanguages.SelectedIndex < cultures.Count)
            culture = cultures[this.lstboxLanguages.SelectedIndex];
        }
      }
      catch
      {
        // A null culture tells the caller nothing usable was selected.
        culture = null;
      }
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (null != components)
          components.Dispose();
      }

      base.Dispose(disposing);
    }

    private void OnListBoxSelectedValueChanged(object sender, EventArgs e)
    {
    }

    #region Windows Form Designer generated code

    private IContainer components;

    private Button bttnOK;
    private ComboBox lstboxLanguages;
    private Label lblChooseLanguage;
    private CheckBox chkboxDoNotDetectCultureAutomatically;

    /// <summary>
    /// Required method for Designer support - do not modify the contents of this method with the code editor.
    /// </summary>
    [SuppressMessage("Microsoft.Maintainability", "CA1506: AvoidExcessiveClassCoupling", Justification = "Make the dialog's appearance and behavior consistent with the initialization page.")]
    private void Create()
    {
      ComponentResourceManager resources = new ComponentResourceManager(typeof(ChoseLanguageDlg));
      this.bttnOK = new Button();
      this.lstboxLanguages = new ComboBox();
      this.lblChooseLanguage = new Label();
      this.chkboxDoNotDetectCultureAutomatically = new CheckBox();
      this.SuspendLayout();
      // 
      // bttnOK
      //
      resources.ApplyResources(this.bttnOK, ChoseLanguageDlg.RS_bttnOK);
      this.bttnOK.DialogResult = DialogResult.OK;
      this.bttnOK.Name = ChoseLanguageDlg.bttnOK_Name;
      this.bttnOK.UseVisualStyleBackColor = true;
      // 
      // lstboxLanguages
      // 
      resources.ApplyResources(this.lstboxLanguages, ChoseLanguageDlg.lstboxLanguages_Name);
      // DropDownList prevents typed entries, so every selected index maps to a cultures entry.
      this.lstboxLanguages.DropDownStyle = ComboBoxStyle.DropDownList;
      this.lstboxLanguages.FormattingEnabled = true;
      this.lstboxLanguages.Name = ChoseLanguageDlg.lstboxLanguages_Name;
      this.lstboxLanguages.SelectedIndexChanged += new EventHandler(this.OnListBoxSelectionChanged);
      this.lstboxLanguages.SelectedValueChanged += new EventHandler(this.OnListBoxSelectedValueChanged);
      // 
      // lblChooseLanguage
      // 
      resources.ApplyResources(this.lblChooseLanguage, ChoseLanguageDlg.RS_lblChooseLanguage);
      this.lblChooseLanguage.Name = ChoseLanguageDlg.lblChooseLanguage_Name;
      // 
      // chkboxDoNotDetectCultureAutomatically
      // 
      resources.ApplyResources(this.chkboxDoNotDetectCultureAutomatically, ChoseLanguageDlg.RS_chkboxDoNotDetectCultureAutomatically);
      this.chkboxDoNotDetectCultureAutomatically.Name = ChoseLanguageDlg.chkboxDoNotDetectCultureAutomatically_Name;
      this.chkboxDoNotDetectCultureAutomatically.UseVisualStyleBackColor = true;
      // 
      // ChoseLanguageDlg
      // 
      resources.ApplyResources(this, ChoseLanguageDlg.RS_Form);
      this.AutoScaleMode = AutoScaleMode.Font;
      this.Controls.Add(this.chkboxDoNotDetectCultureAutomatically);
      this.Controls.Add(this.lblChooseLanguage);
      this.Controls.Add(this.lstboxLanguages);
      this.Controls.Add(this.bttnOK);
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = ChoseLanguageDlg.WND_ChosenLanguageDlg_Name;
      this.ShowIcon = false;
      // The list is filled on Load rather than in the constructor, so closing from OnFormLoad ends
      // ShowDialog before the user sees the form.
      this.Load += new EventHandler(this.OnFormLoad);
      this.ResumeLayout(false);
      this.PerformLayout();

    }
    #endregion
  } // class
} // namespace

namespace Brivelin.CyApp
{
  using System;
  using System.Runtime.InteropServices;
  using System.IO;
  using System.Windows.Forms;
  using System.Security.Permissions;

  using Brivelin.PrilaZo.Win32;
  using System.Security.Principal;

  using Windows = System.Windows.Forms.OSFeature;

  // The ActCtxImpl class implements the Windows XP Theming activation 
  // context used for enabling Windows XP Theming in the application.
  [System.Security.SuppressUnmanagedCodeSecurity]
  internal class ActCtxImpl : IDisposable
  {
    /// <summary>
    /// When act is false nothing is activated and Dispose does nothing, because the cookie stays 0.
    /// </summary>
    public ActCtxImpl(bool act)
    {
      // initialize cookie with zero
      m_cookie = IntPtr.Zero;

      if (act)
      {
        Activate();
      }
    }

    // create a ActCtxImpl out of the ZendeNo.manifest file.
    // this file must be named the same as the executable
    // doing the activating and placed in the same directory.
    private void Activate()
    {
      // Without theme support no context is created or activated and the cookie stays 0.
      if (Windows.Feature.IsPresent(Windows.Themes))
      {
        if (CreateActCtx())
        {
          // activated actatx
          if (!Kernel32Api.ActivateActCtx(s_ahActCtx, ref m_cookie))
          {
            // on error, disable actctx. Subsequent calls to IDisposable.Dispose will be no-op when cookie == 0
            m_cookie = IntPtr.Zero;
          }
        }
      }
    }

    ~ActCtxImpl()
    {
      // Always call dispose the release the actctx - even if an exception is thrown.
      // Otherwise the activation context will remain active until the finalizer is 
      // eventually called on the UI thread itself - this can be far to late to safely
      // release the actctx.
      Dispose(false);
    }
    #region IDisposable Members

    void IDisposable.Dispose()
    {
      Dispose(true);
    }
    #endregion

    private void Dispose(bool disposing)
    {
      // A zero cookie means nothing was activated or it was already deactivated, which makes
      // repeated Dispose calls harmless.
      if (m_cookie == IntPtr.Zero)
      {
        return;
      }

      // The cookie is only cleared on success, so a failed deactivation could be retried by a
      // later Dispose.
      if (Kernel32Api.DeactivateActCtx(0, m_cookie))
      {
        // mark the cookie as disabled
        // we do not know whether the ActCtx has successfully deactivated if we got an exception along the way so in 
        // this case the application will crash anyway
        m_cookie = IntPtr.Zero;
      }

      // it is OK to ignore the call to ReleaseActCtx on error - it will be released when the process exits	
    }

    // create and activate the actctx
    private bool CreateActCtx()
    {
      // The context handle is static and shared by all instances; the lock makes sure only one
      // thread creates it.
      lock (typeof(ActCtxImpl))
      {
        // Once created, the context is reused; it is never released by this class.
        if (!s_actCtxValid)
        {
          // parse the assembly manifest path out of our exe location
          // The calls to Path.GetDirectoryName() and Path.Combine() require PathDiscovery permission. 
          // So they are wrapped by a FileIoPermissionAccess.PathDiscovery assert. 

          string codeBase = null;
          FileIOPermission permission = new FileIOPermission(PermissionState.None);
          permission.AllFiles = FileIOPermissionAccess.PathDiscovery;
          // The assert covers only reading the location and is reverted in finally even if the
          // read throws.
          permission.Assert();
          try
          {
            // Uses the location of the executable, so the manifest path is built
            // from the executable's directory.
            codeBase = Application.ExecutablePath;
          }
          finally
          {
            FileIOPermission.RevertAssert();
          }

          string assemblyPath = null;
          string assemblyDirectory = null;
          if (codeBase != null)
          {
            assemblyDirectory = Path.GetDirectoryName(codeBase);
            assemblyPath = Path.Combine(assemblyDirectory, "ZendeNo.exe.manifest");
          }

          // only build an activation context out of the manifest if the file exists
          // it should always exist unless the app is installed strangely
          if ((assemblyPath != null) && (assemblyDirectory != null))
          {
            s_enableThemingActivationContext = new Kernel32Api.ACTCTX();
            s_enableThemingActivationContext.cbSize =
              Marshal.SizeOf(typeof(Kernel32Api.ACTCTX));
            s_enableThemingActivationContext.lpSource = assemblyPath;
            s_enableThemingActivationContext.lpAssemblyDirectory = assemblyDirectory;
            s_enableThemingActivationContext.dwFlags = Kernel32Api.ACTCTX_FLAG_ASSEMBLY_DIRECTORY_VALID;
            s_ahActCtx = Kernel32Api.CreateActCtx(ref s_enableThemingActivationContext);
            // CreateActCtx returns INVALID_HANDLE_VALUE (-1) on failure; a failure leaves
            // s_actCtxValid false so the next call tries again.
            s_actCtxValid = (s_ahActCtx != new IntPtr(-1));
          }
        }

        return s_actCtxValid;
      }
    }

    // instance data
    IntPtr m_cookie;
    static Kernel32Api.ACTCTX s_enableThemingActivationContext;
    static IntPtr s_ahActCtx;
    static bool s_actCtxValid;
  } // class ActCtxImpl
} // namespace
