using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Application's settings class.
    /// </summary>
    public class AppSettings : CyDialogObject
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="AppSettings"/> class.
        /// </summary>
        public AppSettings()
            : base()
        {
            // Each group is stored in the base collection and reached only through the index
            // recorded at insertion.
            UnitSettings unit = new UnitSettings();
            GridSettings grid = new GridSettings();
            SelectionSettings selection = new SelectionSettings();
            SnapSettings snap = new SnapSettings();
            PathSettings path = new PathSettings();
            CommonSettings common = new CommonSettings();
            ToolSettings tool = new ToolSettings();
            GeneralSettings general = new GeneralSettings();

            // The returned index is kept so each typed property can find its group again, whatever
            // order they were added in.
            idxUnit = dataObjects.Add(unit);
            idxGrid = dataObjects.Add(grid);
            idxSel = dataObjects.Add(selection);
            idxSnap = dataObjects.Add(snap);
            idxPath = dataObjects.Add(path);
            idxCom = dataObjects.Add(common);
            idxTool = dataObjects.Add(tool);
            idxGeneral = dataObjects.Add(general);
        }

        /// <summary>
        /// Gets the unit settings.
        /// </summary>
        /// <value>The unit settings.</value>
        public UnitSettings Unit
        {
            // Returns null if the slot at this index holds a different type.
            get { return dataObjects[idxUnit] as UnitSettings; }
        }

        /// <summary>
        /// Gets the grid settings.
        /// </summary>
        /// <value>The grid settings.</value>
        public GridSettings Grid
        {
            get { return dataObjects[idxGrid] as GridSettings; }
        }

        /// <summary>
        /// Gets the general settings.
        /// </summary>
        /// <value>The general settings.</value>
        public GeneralSettings General
        {
            get { return dataObjects[idxGeneral] as GeneralSettings; }
        }

        /// <summary>
        /// Gets the selection settings.
        /// </summary>
        /// <value>The selection settings.</value>
        public SelectionSettings Selection
        {
            get { return dataObjects[idxSel] as SelectionSettings; }
        }

        /// <summary>
        /// Gets the snap settings.
        /// </summary>
        /// <value>The snap settings.</value>
        public SnapSettings Snap
        {
            get { return dataObjects[idxSnap] as SnapSettings; }
        }

        /// <summary>
        /// Gets the path settings.
        /// </summary>
        /// <value>The path settings.</value>
        public PathSettings Path
        {
            get { return dataObjects[idxPath] as PathSettings; }
        }

        /// <summary>
        /// Gets the common settings.
        /// </summary>
        /// <value>The common settings.</value>
        public CommonSettings Common
        {
            get { return dataObjects[idxCom] as CommonSettings; }
        }

        /// <summary>
        /// Gets the tool settings.
        /// </summary>
        /// <value>The tool settings.</value>
        public ToolSettings Tool
        {
            get { return dataObjects[idxTool] as ToolSettings; }
        }

        /// <summary>
        /// Reads the defaults for all settings.
        /// </summary>
        public void ReadDefaults()
        {
            // Configuration values are tried first with the false flag; only when that read fails
            // does the plain event-args form run as a fallback for the same group.
            if (!Unit.ReadDefaults(new CyDialogDefaultsEventArgs(Unit, false)))
                Unit.ReadDefaults(new CyDialogDefaultsEventArgs(Unit));

            if (!Grid.ReadDefaults(new CyDialogDefaultsEventArgs(Grid, false)))
                Grid.ReadDefaults(new CyDialogDefaultsEventArgs(Grid));

            if (!General.ReadDefaults(new CyDialogDefaultsEventArgs(General, false)))
                General.ReadDefaults(new CyDialogDefaultsEventArgs(General));

            if (!Selection.ReadDefaults(new CyDialogDefaultsEventArgs(Selection, false)))
                Selection.ReadDefaults(new CyDialogDefaultsEventArgs(Selection));

            if (!Snap.ReadDefaults(new CyDialogDefaultsEventArgs(Snap, false)))
                Snap.ReadDefaults(new CyDialogDefaultsEventArgs(Snap));

            if (!Path.ReadDefaults(new CyDialogDefaultsEventArgs(Path, false)))
                Path.ReadDefaults(new CyDialogDefaultsEventArgs(Path));

            if (!Common.ReadDefaults(new CyDialogDefaultsEventArgs(Common, false)))
                Common.ReadDefaults(new CyDialogDefaultsEventArgs(Common));

            if (!Tool.ReadDefaults(new CyDialogDefaultsEventArgs(Tool, false)))
                Tool.ReadDefaults(new CyDialogDefaultsEventArgs(Tool));
        }

        // overridden methods

        /// <summary>
        /// Prepares a dialog to be shown with this <see cref="CyDialogObject"/> instance's data.
        /// </summary>
        /// <param name="args">Page creation arguments.</param>
        /// <returns>List of dialog pages.</returns>
        public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
        {
            args.PageDialog.Text = ResourceHelper.GetString("Application_SettingsDialogTitle");
            // Both data and defaults events are set to Import handling before the base builds the
            // page list.
            args.PageDialog.DataEventHandling = PageEventHandlingType.Import;
            args.PageDialog.DefaultsEventHandling = PageEventHandlingType.Import;
            return base.PreparePageDialog(args);
        }

        // data
        private readonly int idxGeneral;
        private readonly int idxUnit;
        private readonly int idxGrid;
        private readonly int idxSel;
        private readonly int idxSnap;
        private readonly int idxPath;
        private readonly int idxCom;
        private readonly int idxTool;
    }
}
