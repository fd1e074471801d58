/*
 * Keeps a checkable list of tool types, seeded from Application.OptionsControlTools, lets the user
 * check them on a dialog page, and saves the list to a configuration category. ToolSettings owns
 * the CheckableTypeList. ReadDefaults fills it from config and from the registered tools,
 * WriteDefaults stores it as numbered entry and check-state pairs, and CopyValuesTo and Clone
 * carry it between data objects. AddDialogPages creates a ToolSettingsPage in pre-initialized
 * form, so only its size and title are loaded at first; its controls are built when PostInitialize
 * runs. On initialization the page gives its list box the list owned by the settings object, and
 * the three buttons act on that list box.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using CybUtil = Brivelin.PrilaZo;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Serialization;
using CyGUIBase = Brivelin.CyGUI.Base;
using CyConfigOption = Brivelin.PrilaZo.Configuration.CyConfigOption;


namespace Brivelin.CyCore.Settings
{
    public partial class ToolSettingsPage : CyGUIBase.CyUserDialogPage
    {
        private Infragistics.Win.Misc.UltraGroupBox groupBox3;
        private System.Windows.Forms.Button selectNoneButton;
        private System.Windows.Forms.Button invertButton;
        private System.Windows.Forms.Button selectAllButton;
        private CybUtil.Windows.Forms.CheckableTypeListBox typeListBox;
        private System.Windows.Forms.Label label1;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private readonly System.ComponentModel.IContainer components = null;

        public ToolSettingsPage()
            : this(false)
        {
        }

        /// <summary>
        /// With preInitialize true, only the page size and title are read from the page's resources
        /// and the preInitialized flag is set. The controls are not created until PostInitialize
        /// calls InitializePage, so typeListBox and the buttons are null before then.
        /// </summary>
        public ToolSettingsPage(bool preInitialize)
        {
            if (preInitialize)
            {
                this.preInitialized = true;

                System.Resources.ResourceManager res = new System.Resources.ResourceManager(typeof(Settings.ToolSettingsPage));
                this.preInitSize = (System.Drawing.Size)(res.GetObject("$this.Size"));
                this.preInitText = res.GetString("$this.Text");
            }
            else
            {
                InitializePage();
            }
        }

        /// <summary>
        /// cleaning up current resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the controls that a page constructed with preInitialize true skipped, after the
        /// base class has done its part.
        /// </summary>
        public override void PostInitialize()
        {
            base.PostInitialize();

            InitializePage();
        }

        /// <summary>
        /// Builds the page's controls.
        /// </summary>
        private void InitializePage()
        {
            InitializeComponent();
        }

        private void selectAllButton_Click(object sender, System.EventArgs e)
        {
            typeListBox.SelectAll();
        }

        private void selectNoneButton_Click(object sender, System.EventArgs e)
        {
            typeListBox.SelectNone();
        }

        private void invertButton_Click(object sender, System.EventArgs e)
        {
            typeListBox.SelectionInvert();
        }


        #region CyDialogPage members

        /// <summary>
        /// Moves no values between the controls and the data. It only checks that Data is a
        /// ToolSettings and reports DialogUpdated when filling the dialog or DataValidated when
        /// reading back. The updatingDialogData flag makes a re-entrant call return NoOperation.
        /// </summary>
        protected override CyGUIBase.UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if (updatingDialogData)
            {
                return CyGUIBase.UpdateDialogDataResult.NoOperation;
            }

            if (!(this.Data is ToolSettings))
            {
                return CyGUIBase.UpdateDialogDataResult.DataInvalid;
            }

            updatingDialogData = true;

            CyGUIBase.UpdateDialogDataResult res;

            if (!updateDialogData)
            {
                res = CyGUIBase.UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                res = CyGUIBase.UpdateDialogDataResult.DataValidated;
            }

            updatingDialogData = false;

            return res;
        }

        /// <summary>
        /// Hands the list box the CheckableTypeList held by the settings object, which
        /// ToolsWithOptionsControl returns without copying. When Data is not a ToolSettings, the
        /// list box is left untouched here.
        /// </summary>
        protected override void OnInitDialogPage(object sender, Brivelin.CyGUI.Base.CyInitDialogEventArgs e)
        {
            ToolSettings toolSettings = this.Data as ToolSettings;

            if (toolSettings != null)
            {
                typeListBox.TypeSelection = toolSettings.ToolsWithOptionsControl;
            }

            base.OnInitDialogPage(sender, e);
        }
        #endregion

        #region Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Settings.ToolSettingsPage));
            this.groupBox3 = new Infragistics.Win.Misc.UltraGroupBox();
            this.typeListBox = new Brivelin.PrilaZo.Windows.Forms.CheckableTypeListBox();
            this.selectNoneButton = new System.Windows.Forms.Button();
            this.invertButton = new System.Windows.Forms.Button();
            this.selectAllButton = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.groupBox3)).BeginInit();
            this.groupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.label1);
            this.groupBox3.Controls.Add(this.typeListBox);
            this.groupBox3.Controls.Add(this.selectNoneButton);
            this.groupBox3.Controls.Add(this.invertButton);
            this.groupBox3.Controls.Add(this.selectAllButton);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            // 
            // typeListBox
            // 
            this.typeListBox.CheckOnClick = true;
            this.typeListBox.FormattingEnabled = true;
            resources.ApplyResources(this.typeListBox, "typeListBox");
            this.typeListBox.Name = "typeListBox";
            // 
            // selectNoneButton
            // 
            resources.ApplyResources(this.selectNoneButton, "selectNoneButton");
            this.selectNoneButton.Name = "selectNoneButton";
            this.selectNoneButton.Click += new System.EventHandler(this.selectNoneButton_Click);
            // 
            // invertButton
            // 
            resources.ApplyResources(this.invertButton, "invertButton");
            this.invertButton.Name = "invertButton";
            this.invertButton.Click += new System.EventHandler(this.invertButton_Click);
            // 
            // selectAllButton
            // 
            resources.ApplyResources(this.selectAllButton, "selectAllButton");
            this.selectAllButton.Name = "selectAllButton";
            this.selectAllButton.Click += new System.EventHandler(this.selectAllButton_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // ToolSettingsPage
            // 
            this.Controls.Add(this.groupBox3);
            this.Name = "ToolSettingsPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.groupBox3)).EndInit();
            this.groupBox3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }

    /// <summary> 
    /// Tool settings object
    /// interface: CyGUIBase.ICyDialogDefaultsProvider - default settings,
    /// interface: CyGUIBase.ICyDialogPageProvider - adds the tool settings page
    /// </summary>
    public class ToolSettings : CyGUIBase.CyDialogData, CyGUIBase.ICyDialogPageProvider, CyGUIBase.ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Created in the constructors and never replaced. CopyValuesTo refills it in place, so a
        /// reference obtained through ToolsWithOptionsControl still points at this object's list
        /// after a copy.
        /// </summary>
        private readonly CheckableTypeList checkableTypes;

        public ToolSettings()
        {
            checkableTypes = new CheckableTypeList();
        }

        /// <summary>
        /// Copies base data through the base constructor and gives the new object its own list from
        /// CheckableTypeList.Copy, cast back to CheckableTypeList.
        /// </summary>
        public ToolSettings(ToolSettings source)
            : base(source)
        {
            this.checkableTypes = (CheckableTypeList)(source.checkableTypes.Copy());
        }

        public CheckableTypeList ToolsWithOptionsControl
        {
            get
            {
                return this.checkableTypes;
            }
        }

        public bool ShowOptionsControl(Type toolType)
        {
            return false;
        }

        #region CyDialogData Members

        /// <summary>
        /// A null destination throws. Copying onto itself, or onto a destination that is not a
        /// ToolSettings, does nothing.
        /// </summary>
        public override void CopyValuesTo(CyGUIBase.CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException(Util.GetLoading("031ba1000"));
            }

            if (destination == this)
            {
                return;
            }

            ToolSettings toolSettings = destination as ToolSettings;
            if (toolSettings == null)
            {
                return;
            }

            this.CopyFromThisToDestination(toolSettings);
        }

        #endregion

        #region ICyDialogPageProvider Members

        /// <summary>
        /// Returns false only for null args. The page is created pre-initialized and linked to this
        /// object with SetDataReference. It is added under args.ParentPageNode when one is given,
        /// otherwise at the top level of args.PageContainer.
        /// </summary>
        public bool AddDialogPages(CyGUIBase.CyDialogPageArgs args)
        {
            if (args == null)
            {
                return false;
            }

            Settings.ToolSettingsPage page = new ToolSettingsPage(true);
            page.SetDataReference(this);

            page.ListImage = ResourceHelper.LoadBitmap(("c46688d9"));
            page.TreeImage = ResourceHelper.LoadBitmap(("010001a2"));

            if (args.ParentPageNode != null)
            {
                CyGUIBase.CyPageNode pageNode = args.ParentPageNode.PageNodes.Add(page);
            }
            else
            {
                CyGUIBase.CyPageNode pageNode = args.PageContainer.PageNodes.Add(page);
            }

            return true;
        }

        #endregion

        #region ICyDialogDefaultsProvider Members
        /// <summary>
        /// Without a config category, fills the list from Application.OptionsControlTools only if
        /// the list is still empty, and returns false. Otherwise reads entries indexed from 0 and
        /// stops at the first index with no option or a null value. Example: with entries 0, 1 and
        /// 3 stored, 0 and 1 are read and 3 is ignored.
        /// </summary>
        public bool ReadDefaults(CyGUIBase.CyDialogDefaultsEventArgs eventArgs)
        {

            CybUtil.Configuration.CyConfigCategory configCategory = eventArgs.ConfigCategory;
            if (configCategory == null)
            {
                #region add all tools with options dlgs from Application.OptionsControlTools to checkableTypes

                if (checkableTypes.Count == 0)
                {
                    foreach (var type in Application.OptionsControlTools)
                    {
                        CheckableType checkableType = new CheckableType(type.Key, type.Value);
                        checkableTypes.Add(checkableType);
                    }
                }

                #endregion add all tools with options dlgs from Application.OptionsControlTools to checkableTypes

                return false;
            }

            int i = 0;
            CyConfigOption checkableTypeOption = configCategory.Options[string.Format("CheckableTypeEntry{0}{1}", CyConfig.DefaultTypeSubTypeSeparator, i)];

            // The list is emptied only if entry 0 exists; with no stored entries, the current
            // items are kept and only missing registered tools are added below.
            if (checkableTypeOption != null && checkableTypeOption.Value != null)
            {
                checkableTypes.Clear();                
            }
            
            while (checkableTypeOption != null && checkableTypeOption.Value != null)
            {
                Type checkableType = null;
                // A type name that cannot be resolved either throws, which is logged, or yields
                // null. Its entry is then skipped while i still advances, so later entries are
                // still read.
                try
                {
                    checkableType = Type.GetType((string)checkableTypeOption.Value);
                }
                catch (Exception ex)
                {
                    CybUtil.Logging.Log(
                        this,
                        "Could not create CheckableType from config.",
                        ex, CybUtil.LoggingType.Error);
                }

                if (checkableType != null)
                {
                    // The sub text comes from the registered tool map, not from the config; a
                    // stored type that is not registered gets an empty string.
                    string subText = string.Empty;
                    if (Brivelin.CyCore.Application.OptionsControlTools.ContainsKey(checkableType))
                    {
                        subText = Brivelin.CyCore.Application.OptionsControlTools[checkableType];
                    }

                    // A missing check-state key defaults to true, so such an entry loads checked.
                    bool checkState = configCategory.GetValue<bool>(string.Format("CheckableTypeCheckState{0}{1}", CyConfig.DefaultTypeSubTypeSeparator, i), true);

                    CheckableType temp = new CheckableType(checkableType, subText, checkState);
                    checkableTypes.Add(temp);
                }

                i++;
                checkableTypeOption = configCategory.Options[string.Format("CheckableTypeEntry{0}{1}", CyConfig.DefaultTypeSubTypeSeparator, i)];
            }
          
                #region add all tools with options dlgs from Application.OptionsControlTools to checkableTypes

                // Appends registered tools that the stored entries did not name, so they follow
                // the saved ones in the list.
                foreach (var t in Application.OptionsControlTools)
                {
                    if (!checkableTypes.ContainsType(t.Key))
                    {
                        CheckableType checkableType = new CheckableType(t.Key, t.Value);
                        checkableTypes.Add(checkableType);
                    }
                }

                #endregion add all tools with options dlgs from Application.OptionsControlTools to checkableTypes

            return true;
        }

        public bool WriteDefaults(CyGUIBase.CyDialogDefaultsEventArgs eventArgs)
        {
            CybUtil.Configuration.CyConfigCategory configCategory = eventArgs.ConfigCategory;
            if (configCategory == null)
            {
                return false;
            }

            // Removes every option in the category, so entries from an earlier, longer list do not
            // remain past the new last index, where ReadDefaults would read them back.
            configCategory.Options.Clear();

            int i = 0;

            foreach (CheckableType checkableType in this.checkableTypes)
            {
                CyConfigOption checkableTypeOption = configCategory.Options[string.Format("CheckableTypeEntry{0}{1}", CyConfig.DefaultTypeSubTypeSeparator, i), true];
                if (checkableTypeOption != null)
                {
                    checkableTypeOption.Value = CybUtil.Serialization.Util.GetSmartTypeDescription(checkableType.Type);

                    configCategory.SetValue(
                        string.Format("CheckableTypeCheckState{0}{1}", CyConfig.DefaultTypeSubTypeSeparator, i),
                        checkableType.Checked);

                    // i advances only when an option was obtained, which keeps the indices
                    // contiguous; ReadDefaults stops at the first missing index.
                    i++;
                }
            }

            bool dialogDirty = ((CybUtil.Configuration.CyConfigBase)configCategory).Configuration.PersistChanges();

            return dialogDirty;
        }

        #endregion

        #region Clone

        public override object Clone()
        {
            return new ToolSettings(this);
        }

        /// <summary>
        /// Empties the destination's list and refills it with this list's items in order, keeping
        /// the destination's list object.
        /// </summary>
        private void CopyFromThisToDestination(ToolSettings destination)
        {
            destination.checkableTypes.Clear();

            foreach (CheckableType o in this.checkableTypes)
            {
                destination.checkableTypes.Add(o);
            }
        }

        #endregion
    }

}
