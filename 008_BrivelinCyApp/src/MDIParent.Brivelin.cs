namespace Brivelin.CyApp
{
    using Infragistics.Win;
    using Infragistics.Win.UltraWinStatusBar;
    using Infragistics.Win.UltraWinToolbars;
    using IO = Brivelin.PrilaZo.IO;
    using System;
    using System.Windows.Forms;
    using ViewMap3D = Brivelin.CyCore.ViewMap3D;

    public partial class MDIParent : System.Windows.Forms.Form, Brivelin.CyCore.IMDIParent
    {
        internal bool IsTabbedMdiEnabled
        {
            get
            {
                return this.mTabbedMdiManager.Enabled;
            }
        }

        void UpdateViewTools(bool enabled,
            ViewMap3D viewMap)
        {
            this.MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);

            try
            {
                UltraToolbar toolbar = this.mView3DToolbar;
                ToolEnumerator enumerator = toolbar.Tools.GetEnumerator();

                try
                {
                    while (enumerator.MoveNext())
                    {
                        ToolBase tool = enumerator.Current;
                        tool.SharedProps.Enabled = enabled;
                    }
                }
                finally
                {
                    (enumerator as IDisposable)?.Dispose();
                }

                if (enabled && viewMap != null)
                {
                    if (this.mView3DToolbar.Tools[A.MR.L(5587)] is PopupMenuTool displayMenu)
                    {
                        if (viewMap.DisplayMode == Brivelin.MeltaBex.Public.DisplayMode.Wire)
                        {
                            if (displayMenu.Tools[A.MR.L(5610)] is StateButtonTool displayTool)
                            {
                                displayTool.Checked = true;
                                displayMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    displayTool.SharedProps.AppearancesSmall.Appearance.Image;
                            }
                        }
                        else if (viewMap.DisplayMode == Brivelin.MeltaBex.Public.DisplayMode.Inklined)
                        {
                            if (displayMenu.Tools[A.MR.L(5627)] is StateButtonTool displayTool)
                            {
                                displayTool.Checked = true;
                                displayMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    displayTool.SharedProps.AppearancesSmall.Appearance.Image;
                            }
                        }
                        else if (viewMap.DisplayMode == Brivelin.MeltaBex.Public.DisplayMode.Transparent)
                        {
                            if (displayMenu.Tools[A.MR.L(5652)] is StateButtonTool displayTool)
                            {
                                displayTool.Checked = true;
                                displayMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    displayTool.SharedProps.AppearancesSmall.Appearance.Image;
                            }
                        }
                        else if (viewMap.DisplayMode == Brivelin.MeltaBex.Public.DisplayMode.HiddenLine)
                        {
                            if (displayMenu.Tools[A.MR.L(5685)] is StateButtonTool displayTool)
                            {
                                displayTool.Checked = true;
                                displayMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    displayTool.SharedProps.AppearancesSmall.Appearance.Image;
                            }
                        }
                        else if (viewMap.DisplayMode == Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured)
                        {
                            if (displayMenu.Tools[A.MR.L(5702)] is StateButtonTool displayTool)
                            {
                                displayTool.Checked = true;
                                displayMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    displayTool.SharedProps.AppearancesSmall.Appearance.Image;
                            }
                        }
                    }

                    if (this.mView3DToolbar.Tools[A.MR.L(5731)] is StateButtonTool orthoTool)
                        orthoTool.Checked = viewMap.IsOrtho;
                    if (this.mView3DToolbar.Tools[A.MR.L(5750)] is StateButtonTool lightsTool)
                        lightsTool.Checked = viewMap.InternalLightsOn;

                    if (this.mView3DToolbar.Tools[A.MR.L(5779)] is PopupMenuTool backgroundMenu)
                    {
                        if (viewMap.BackgroundMode == Brivelin.MeltaBex.Public.BackgroundMode.None)
                        {
                            if (backgroundMenu.Tools[A.MR.L(5808)] is StateButtonTool backgroundTool)
                            {
                                backgroundTool.Checked = true;
                                backgroundMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    backgroundTool.SharedProps.AppearancesSmall.Appearance.Image;
                                return;
                            }
                        }
                        else if (viewMap.BackgroundMode == Brivelin.MeltaBex.Public.BackgroundMode.ImageEnvMap)
                        {
                            if (backgroundMenu.Tools[A.MR.L(5827)] is StateButtonTool backgroundTool)
                            {
                                backgroundTool.Checked = true;
                                backgroundMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    backgroundTool.SharedProps.AppearancesSmall.Appearance.Image;
                                return;
                            }
                        }
                        else if (viewMap.BackgroundMode == Brivelin.MeltaBex.Public.BackgroundMode.SingleColor)
                        {
                            if (backgroundMenu.Tools[A.MR.L(5852)] is StateButtonTool backgroundTool)
                            {
                                backgroundTool.Checked = true;
                                backgroundMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    backgroundTool.SharedProps.AppearancesSmall.Appearance.Image;
                                return;
                            }
                        }
                        else if (viewMap.BackgroundMode == Brivelin.MeltaBex.Public.BackgroundMode.GradientColors)
                        {
                            if (backgroundMenu.Tools[A.MR.L(5867)] is StateButtonTool backgroundTool)
                            {
                                backgroundTool.Checked = true;
                                backgroundMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    backgroundTool.SharedProps.AppearancesSmall.Appearance.Image;
                                return;
                            }
                        }
                        else if (viewMap.BackgroundMode == Brivelin.MeltaBex.Public.BackgroundMode.ImageStretch)
                        {
                            if (backgroundMenu.Tools[A.MR.L(5890)] is StateButtonTool backgroundTool)
                            {
                                backgroundTool.Checked = true;
                                backgroundMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    backgroundTool.SharedProps.AppearancesSmall.Appearance.Image;
                                return;
                            }
                        }
                        else if (viewMap.BackgroundMode == Brivelin.MeltaBex.Public.BackgroundMode.Sky)
                        {
                            if (backgroundMenu.Tools[A.MR.L(5917)] is StateButtonTool backgroundTool)
                            {
                                backgroundTool.Checked = true;
                                backgroundMenu.SharedProps.AppearancesSmall.Appearance.Image =
                                    backgroundTool.SharedProps.AppearancesSmall.Appearance.Image;
                            }
                        }
                    }
                }
            }
            finally
            {
                this.MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
            }
        }

        void UpdateSettingsTools()
        {
            bool eventsEnabled = this.MainToolbarsManager.EventManager.IsEnabled(ToolbarEventIds.ToolValueChanged);

            try
            {
                if (eventsEnabled)
                    this.MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);

                if (this.mViewControlToolbar.Tools[A.MR.L(5954)] is StateButtonTool gridTool)
                    gridTool.Checked = Brivelin.CyCore.Application.Settings.Grid.Enabled;
                if (this.mViewControlToolbar.Tools[A.MR.L(5963)] is StateButtonTool snapTool)
                    snapTool.Checked = Brivelin.CyCore.Application.Settings.Snap.Enabled;
                if (this.mViewControlToolbar.Tools[A.MR.L(5972)] is StateButtonTool lineWidthTool)
                    lineWidthTool.Checked = Brivelin.CyCore.Application.Settings.Common.ShowLineWidth;
                if (this.mViewControlToolbar.Tools[A.MR.L(5999)] is StateButtonTool guidesTool)
                    guidesTool.Checked = Brivelin.CyCore.Application.Settings.Common.ShowGuides;

                this.UpdateActiveViewToggles();
            }
            finally
            {
                if (eventsEnabled)
                    this.MainToolbarsManager.EventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
            }
        }

        static void CheckToolInGroup(ToolBase checkedTool,
            UltraToolbar toolbar,
            bool visibleOnly)
        {
            ToolEnumerator enumerator = toolbar.Tools.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    ToolBase tool = enumerator.Current;
                    if (visibleOnly)
                    {
                        if (tool.InstanceProps.Visible != DefaultableBoolean.True)
                            continue;
                    }

                    if (tool is StateButtonTool stateTool)
                        stateTool.Checked = stateTool == checkedTool;
                }
            }
            finally
            {
                (enumerator as IDisposable)?.Dispose();
            }

            if (checkedTool.OwnerIsMenu)
            {
                if (checkedTool.OwningMenu is PopupMenuTool owningMenu)
                {
                    enumerator = owningMenu.Tools.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            ToolBase menuTool = enumerator.Current;
                            if (visibleOnly)
                            {
                                if (menuTool.InstanceProps.Visible != DefaultableBoolean.True)
                                    continue;
                            }

                            if (menuTool is StateButtonTool menuStateTool)
                                menuStateTool.Checked = menuStateTool == checkedTool;
                        }
                    }
                    finally
                    {
                        (enumerator as IDisposable)?.Dispose();
                    }

                    owningMenu.SharedProps.AppearancesSmall.Appearance.Image =
                        checkedTool.SharedProps.AppearancesSmall.Appearance.Image;
                    owningMenu.SharedProps.Caption = checkedTool.SharedProps.Caption;
                }
            }
        }

        void InitializeCatalogDirectories()
        {
            this.mCatalog.RootDirectory = Brivelin.PrilaZo.GlobalConfig.CatalogPath;
            this.mCatalog.ObjectsDirectory =
                IO.IOManager.IORegistry[IO.CyFileType.Object].DefaultPaths.GetDefaultPathListItem()
                    .GetSubPath(Brivelin.PrilaZo.GlobalConfig.CatalogPath);

            this.mCatalog.TexturesDirectory =
                IO.IOManager.IORegistry[IO.CyFileType.Image].DefaultPaths.GetDefaultPathListItem()
                    .GetSubPath(Brivelin.PrilaZo.GlobalConfig.CatalogPath);

            this.mCatalog.MaterialsDirectory =
                IO.IOManager.IORegistry[IO.CyFileType.Material].DefaultPaths.GetDefaultPathListItem()
                    .GetSubPath(Brivelin.PrilaZo.GlobalConfig.CatalogPath);

            this.mCatalog.Graphics2DDirectory =
                IO.IOManager.IORegistry[IO.CyFileType.Graphics2D].DefaultPaths.GetDefaultPathListItem()
                    .GetSubPath(Brivelin.PrilaZo.GlobalConfig.CatalogPath);

            this.mCatalog.AECDirectory =
                Brivelin.PrilaZo.GlobalConfig.AECPaths.GetDefaultPathListItem()
                    .GetSubPath(Brivelin.PrilaZo.GlobalConfig.CatalogPath);
        }

        void CreateStatusPanels()
        {
            UltraStatusPanel panel = this.mStatusBar.Panels.Add(PanelStyle.Text);
            panel.SizingMode = PanelSizingMode.Spring;
            this.mInfoPanel = panel;

            panel = this.mStatusBar.Panels.Add(PanelStyle.Text);
            panel.SizingMode = PanelSizingMode.Fixed;
            panel.Width = 80;
            this.mNorthPanel = panel;

            panel = this.mStatusBar.Panels.Add(PanelStyle.Text);
            panel.SizingMode = PanelSizingMode.Fixed;
            panel.Width = 80;
            this.mEastPanel = panel;

            panel = this.mStatusBar.Panels.Add(PanelStyle.Text);
            panel.SizingMode = PanelSizingMode.Fixed;
            panel.Width = 80;
            this.mHeightPanel = panel;
        }

        void InitializeTabbedMdi()
        {
            this.mTabbedMdiManager.TabGroupSettings.MaxTabWidth = 150;
            this.mTabbedMdiManager.TabSettings.TabAppearance.TextTrimming = TextTrimming.EllipsisWord;
            this.mTabbedMdiManager.SplitterBorderStyle = UIElementBorderStyle.None;
            this.mTabbedMdiManager.SplitterWidth = 3;

            if (this.MainToolbarsManager.Tools[A.MR.L(6020)] is StateButtonTool tabbedTool)
                this.mTabbedMdiManager.Enabled = tabbedTool.Checked;
        }

        void SetToolState(ToolBase tool,
            bool keepHidden,
            bool enabled,
            bool visible,
            bool includeMenus,
            System.Collections.ArrayList excludedKeys)
        {
            try
            {
                if (excludedKeys != null)
                {
                    for (int index = 0; index < excludedKeys.Count; index++)
                    {
                        if (tool.Key == (string)excludedKeys[index])
                            return;
                    }
                }

                if (tool is PopupMenuTool menu)
                {
                    if (includeMenus)
                    {
                        if (!(tool.InstanceProps.Visible == DefaultableBoolean.False && keepHidden))
                        {
                            tool.SharedProps.Enabled = enabled;
                            tool.InstanceProps.Visible = visible
                                ? DefaultableBoolean.True
                                : DefaultableBoolean.False;
                        }
                    }

                    ToolEnumerator enumerator = menu.Tools.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            ToolBase child = enumerator.Current;
                            this.SetToolState(child, keepHidden, enabled, visible, includeMenus, excludedKeys);
                        }
                    }
                    finally
                    {
                        (enumerator as IDisposable)?.Dispose();
                    }
                }
                else if (!(tool.InstanceProps.Visible == DefaultableBoolean.False && keepHidden))
                {
                    tool.SharedProps.Enabled = enabled;
                    tool.InstanceProps.Visible = visible
                        ? DefaultableBoolean.True
                        : DefaultableBoolean.False;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
    }
}
