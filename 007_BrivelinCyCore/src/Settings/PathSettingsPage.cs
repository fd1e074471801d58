/*
 * Edits the three path lists of a PathSettings object held in Data: material, object and texture,
 * each in its own folder list box. UpdateDialogData copies the items in one direction per call.
 * With true, it clears each settings list and refills it from its control. With false, it clears
 * each control and refills it from the settings. Items are added as they stand, without the Clone
 * call that PathSettings uses when copying. The constructor routes each list box's PathListChanged
 * event to OnDialogPageChanged, and the updatingDialogData flag turns calls made during a transfer
 * into NoOperation.
 */
using System.ComponentModel;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Contains GUI for path settings
    /// </summary>
    public class PathSettingsPage : CyUserDialogPage
    {
        // COMPONENT DESIGNER
        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PathSettingsPage));
            this.m_materialGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_materialControl = new Brivelin.CyGUI.Controls.FolderListBox();
            this.m_objectGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_objectControl = new Brivelin.CyGUI.Controls.FolderListBox();
            this.m_textureGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_textureControl = new Brivelin.CyGUI.Controls.FolderListBox();
            ((System.ComponentModel.ISupportInitialize)(this.m_materialGroupBox)).BeginInit();
            this.m_materialGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_objectGroupBox)).BeginInit();
            this.m_objectGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_textureGroupBox)).BeginInit();
            this.m_textureGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // m_materialGroupBox
            // 
            this.m_materialGroupBox.Controls.Add(this.m_materialControl);
            resources.ApplyResources(this.m_materialGroupBox, "m_materialGroupBox");
            this.m_materialGroupBox.Name = "m_materialGroupBox";
            // 
            // m_materialControl
            // 
            resources.ApplyResources(this.m_materialControl, "m_materialControl");
            this.m_materialControl.MenuAllowMultiSelect = false;
            this.m_materialControl.Name = "m_materialControl";
            this.m_materialControl.ShowCheckBoxes = false;
            // 
            // m_objectGroupBox
            // 
            this.m_objectGroupBox.Controls.Add(this.m_objectControl);
            resources.ApplyResources(this.m_objectGroupBox, "m_objectGroupBox");
            this.m_objectGroupBox.Name = "m_objectGroupBox";
            this.m_objectGroupBox.UseAppStyling = false;
            // 
            // m_objectControl
            // 
            resources.ApplyResources(this.m_objectControl, "m_objectControl");
            this.m_objectControl.MenuAllowMultiSelect = false;
            this.m_objectControl.Name = "m_objectControl";
            this.m_objectControl.ShowCheckBoxes = false;
            // 
            // m_textureGroupBox
            // 
            this.m_textureGroupBox.Controls.Add(this.m_textureControl);
            resources.ApplyResources(this.m_textureGroupBox, "m_textureGroupBox");
            this.m_textureGroupBox.Name = "m_textureGroupBox";
            this.m_textureGroupBox.UseAppStyling = false;
            // 
            // m_textureControl
            // 
            resources.ApplyResources(this.m_textureControl, "m_textureControl");
            this.m_textureControl.MenuAllowMultiSelect = false;
            this.m_textureControl.Name = "m_textureControl";
            this.m_textureControl.ShowCheckBoxes = false;
            // 
            // PathSettingsPage
            // 
            this.Controls.Add(this.m_textureGroupBox);
            this.Controls.Add(this.m_objectGroupBox);
            this.Controls.Add(this.m_materialGroupBox);
            this.Name = "PathSettingsPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.m_materialGroupBox)).EndInit();
            this.m_materialGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_objectGroupBox)).EndInit();
            this.m_objectGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_textureGroupBox)).EndInit();
            this.m_textureGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes an instance of the PathSettingsPage class.
        /// </summary>
        public PathSettingsPage()
        {
            // Must run before the subscriptions below, because the list box fields are null until
            // it creates them.
            InitializeComponent();
            m_materialControl.PathListChanged += new System.EventHandler(OnDialogPageChanged);
            m_objectControl.PathListChanged += new System.EventHandler(OnDialogPageChanged);
            m_textureControl.PathListChanged += new System.EventHandler(OnDialogPageChanged);
        }
        #endregion

        #region Fields
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private Infragistics.Win.Misc.UltraGroupBox m_materialGroupBox;
        private Infragistics.Win.Misc.UltraGroupBox m_objectGroupBox;
        private Infragistics.Win.Misc.UltraGroupBox m_textureGroupBox;
        private Brivelin.CyGUI.Controls.FolderListBox m_materialControl;
        private Brivelin.CyGUI.Controls.FolderListBox m_objectControl;
        private Brivelin.CyGUI.Controls.FolderListBox m_textureControl;

        private IContainer components;
        #endregion

        // METHODS
        #region Methods

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; 
        /// otherwise, false.</param>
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
        /// Updates the dialog data.
        /// </summary>
        /// <param name="updateDialogData">Determines the direction of 
        /// the data update.</param>
        /// <returns>Result of the data update. </returns>
        override protected UpdateDialogDataResult UpdateDialogData(
            bool updateDialogData)
        {
            UpdateDialogDataResult r = UpdateDialogDataResult.NoOperation;

            // A call made during a running transfer returns NoOperation and changes nothing.
            if (this.updatingDialogData)
            {
                return r;
            }

            PathSettings settings = Data as PathSettings;
            if (settings == null)
            {
                // Returns without setting the guard flag, so a later call with valid Data still
                // runs.
                return UpdateDialogDataResult.DataInvalid;
            }

            updatingDialogData = true;

            // The true direction takes the controls as the source and replaces the settings' lists
            // completely.
            if (updateDialogData)
            {
                // update settings
                settings.MaterialPaths.Clear();

                // PathListItems is enumerated as object. The as-cast skips any entry that is not a
                // PathListItem instead of throwing.
                foreach (object o in m_materialControl.PathListItems)
                {
                    PathListItem pathItem = o as PathListItem;
                    if (pathItem != null)
                    {
                        // The index returned by Add is not used.
                        int rm = settings.MaterialPaths.Add(pathItem);
                    }
                }

                settings.ObjectPaths.Clear();

                foreach (object o in m_objectControl.PathListItems)
                {
                    PathListItem pathItem = o as PathListItem;
                    if (pathItem != null)
                    {
                        settings.ObjectPaths.Add(pathItem);
                    }
                }

                settings.TexturePaths.Clear();

                foreach (object o in m_textureControl.PathListItems)
                {
                    PathListItem pathItem = o as PathListItem;
                    if (pathItem != null)
                    {
                        int rt = settings.TexturePaths.Add(pathItem);
                    }
                }

                r = UpdateDialogDataResult.DataValidated;
            }
            else
            {
                // read settings
                m_materialControl.PathListItems.Clear();

                // Clearing each control first means its list ends up holding exactly the items
                // from the settings.
                foreach (PathListItem pathItem in settings.MaterialPaths)
                {
                    int r_m = m_materialControl.PathListItems.Add(pathItem);
                }

                m_objectControl.PathListItems.Clear();

                foreach (PathListItem pathItem in settings.ObjectPaths)
                {
                    int r_m = m_objectControl.PathListItems.Add(pathItem);
                }

                m_textureControl.PathListItems.Clear();

                foreach (PathListItem pathItem in settings.TexturePaths)
                {
                    int r_m = m_textureControl.PathListItems.Add(pathItem);
                }

                r = UpdateDialogDataResult.DialogUpdated;
            }

            // Both directions reach this line, so the flag is cleared before the result is
            // returned.
            updatingDialogData = false;

            return r;
        }

        #endregion
    }
}
