using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Graphics3D;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// The settings of the 3D views (view, 3D snap, sun and moon, raytrace, walkthrough), shown
    /// together in one page dialog like the application settings.
    /// </summary>
    public class VisuSettings : CyDialogObject
    {
        public VisuSettings()
            : base()
        {
            idxView = dataObjects.Add(new ViewSettings());
            idxSnap3d = dataObjects.Add(new Snap3dSettings());
            idxSunAndMoon = dataObjects.Add(new SunAndMoonData());
            idxRaytrace = dataObjects.Add(new RaytraceSettings());
            idxWalkthrough = dataObjects.Add(new WalkthroughSettings());
        }

        /// <summary>
        /// The view and 3D snap settings a preview control shows now.
        /// </summary>
        public VisuSettings(Brivelin.Preview.BrivelinPreview preview)
            : this()
        {
            View.RetrieveFromPreview(preview);
            Snap3d.RetrieveFromPreview(preview);
        }

        /// <summary>
        /// Gives the view and 3D snap settings to a preview control.
        /// </summary>
        public void ApplyToPreview(Brivelin.Preview.BrivelinPreview preview)
        {
            View.ApplyToPreview(preview);
            Snap3d.ApplyToPreview(preview);
        }

        public ViewSettings View
        {
            get { return dataObjects[idxView] as ViewSettings; }
        }

        public Snap3dSettings Snap3d
        {
            get { return dataObjects[idxSnap3d] as Snap3dSettings; }
        }

        public SunAndMoonData SunAndMoon
        {
            get { return dataObjects[idxSunAndMoon] as SunAndMoonData; }
        }

        public RaytraceSettings Raytrace
        {
            get { return dataObjects[idxRaytrace] as RaytraceSettings; }
        }

        public WalkthroughSettings Walkthrough
        {
            get { return dataObjects[idxWalkthrough] as WalkthroughSettings; }
        }

        public void ReadDefaults()
        {
            // As in AppSettings: the configuration is read first, the built-in defaults only when
            // that read fails.
            if (!View.ReadDefaults(new CyDialogDefaultsEventArgs(View, false)))
                View.ReadDefaults(new CyDialogDefaultsEventArgs(View));

            if (!Snap3d.ReadDefaults(new CyDialogDefaultsEventArgs(Snap3d, false)))
                Snap3d.ReadDefaults(new CyDialogDefaultsEventArgs(Snap3d));

            if (!SunAndMoon.ReadDefaults(new CyDialogDefaultsEventArgs(SunAndMoon, false)))
                SunAndMoon.ReadDefaults(new CyDialogDefaultsEventArgs(SunAndMoon));

            if (!Raytrace.ReadDefaults(new CyDialogDefaultsEventArgs(Raytrace, false)))
                Raytrace.ReadDefaults(new CyDialogDefaultsEventArgs(Raytrace));

            if (!Walkthrough.ReadDefaults(new CyDialogDefaultsEventArgs(Walkthrough, false)))
                Walkthrough.ReadDefaults(new CyDialogDefaultsEventArgs(Walkthrough));
        }

        private readonly int idxView;
        private readonly int idxSnap3d;
        private readonly int idxSunAndMoon;
        private readonly int idxRaytrace;
        private readonly int idxWalkthrough;
    }
}
