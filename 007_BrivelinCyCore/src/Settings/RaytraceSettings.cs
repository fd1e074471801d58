using System;
using System.Threading;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Serialization;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Specialized headless settings class that stores settings concerning the rendering of preview instances.
    /// </summary>
    [Serializable]
    public class RaytraceSettings : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="RaytraceSettings"/> class.
        /// </summary>
        public RaytraceSettings()
            : base(typeof(BView3D), 0)
        {
            // Constructor defaults mirror the fallbacks used when deserializing and when reading
            // configuration defaults.
            this.aaMode = AntialiasMode.None;

            this.ambientOcclusion = false;
            this.ambientOcclusionIntensity = 0.75;
            this.ambientOcclusionSamples = 10;

            this.environmentLighting = false;
            this.environmentLightingIntensity = 1;
            this.environmentLightingSamples = 20;
            this.environmentLightingShadows = true;

            this.priority = ThreadPriority.Normal;
            this.panorama = false;

            this.overrideShadowSettings = false;
            this.shadowSamples = 25;
            this.smoothShadows = false;
        }

        /// <summary>
        /// Copy constructor.
        /// </summary>
        /// <param name="source">The source object.</param>
        public RaytraceSettings(RaytraceSettings source)
            : base(source)
        {
            // The base copy constructor has already copied the base state; this call fills in the
            // raytrace fields through the private typed overload.
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="RaytraceSettings"/> class.
        /// </summary>
        /// <param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> to populate with data.</param>
        /// <param name="context">The destination for this serialization.</param>
        protected RaytraceSettings(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
            // Each key falls back to a default when absent from the stream, so data written before
            // a key existed still loads.
            this.aaMode = Util.Deserialize<AntialiasMode>(info, "AAPreviewMode", AntialiasMode.None);

            this.ambientOcclusion = Util.Deserialize<bool>(info, "AmbientOcclusion", false);
            this.ambientOcclusionIntensity = Util.Deserialize<double>(info, "AmbientOcclusionIntensity", 0.75);
            this.ambientOcclusionSamples = Util.Deserialize<int>(info, "AmbientOcclusionSamples", 10);

            this.environmentLighting = Util.Deserialize<bool>(info, "EnvironmentLighting", false);
            // This fallback of 1 matches the constructor and configuration default.
            this.environmentLightingIntensity = Util.Deserialize<double>(info, "EnvironmentLightingIntensity", 1);
            this.environmentLightingSamples = Util.Deserialize<int>(info, "EnvironmentLightingSamples", 20);
            this.environmentLightingShadows = Util.Deserialize<bool>(info, "EnvironmentLightingShadows", true);

            this.priority = Util.Deserialize<ThreadPriority>(info, "PreviewPriority", ThreadPriority.Normal);
            this.panorama = Util.Deserialize<bool>(info, "PreviewPanorama", false);

            this.overrideShadowSettings = Util.Deserialize<bool>(info, "OverrideShadowSettings", false);
            this.shadowSamples = Util.Deserialize<int>(info, "ShadowSamples", 25);
            this.smoothShadows = Util.Deserialize<bool>(info, "SmoothShadows", false);
        }

        // properties

        /// <summary>
        /// Gets or sets the anti-aliasing mode.
        /// </summary>
        /// <value>
        /// The anti-aliasing mode.
        /// </value>
        /// <remarks>
        /// <para>Permissible value is one of <see cref="AntialiasMode"/>.</para>
        /// </remarks>
        public AntialiasMode AAMode
        {
            get { return this.aaMode; }
            set { this.aaMode = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether ambient occlusion is to be used as a lighting model.
        /// </summary>
        /// <value>
        ///   <c>true</c> if ambient occlusion is to be used as a lighting model; otherwise, <c>false</c>.
        /// </value>
        public bool AmbientOcclusion
        {
            get { return this.ambientOcclusion; }
            set { this.ambientOcclusion = value; }
        }

        /// <summary>
        /// Gets or sets the intensity of ambient occlusion.
        /// </summary>
        /// <value>
        /// The intensity of ambient occlusion.
        /// </value>
        public double AmbientOcclusionIntensity
        {
            get { return this.ambientOcclusionIntensity; }
            set { this.ambientOcclusionIntensity = value; }
        }

        /// <summary>
        /// Gets or sets the number of samples used by ambient occlusion.
        /// </summary>
        /// <value>
        /// The number of samples used by ambient occlusion.
        /// </value>
        public int AmbientOcclusionSamples
        {
            get { return this.ambientOcclusionSamples; }
            set { this.ambientOcclusionSamples = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether environment lighting is to be used as a lighting model.
        /// </summary>
        /// <value>
        ///   <c>true</c> if environment lighting is to be used as a lighting model; otherwise, <c>false</c>.
        /// </value>
        public bool EnvironmentLighting
        {
            get { return this.environmentLighting; }
            set { this.environmentLighting = value; }
        }

        /// <summary>
        /// Gets or sets the intensity of environment lighting.
        /// </summary>
        /// <value>
        /// The intensity of environment lighting.
        /// </value>
        public double EnvironmentLightingIntensity
        {
            get { return this.environmentLightingIntensity; }
            set { this.environmentLightingIntensity = value; }
        }

        /// <summary>
        /// Gets or sets the number of samples used by environment lighting.
        /// </summary>
        /// <value>
        /// The number of samples used by environment lighting.
        /// </value>
        public int EnvironmentLightingSamples
        {
            get { return this.environmentLightingSamples; }
            set { this.environmentLightingSamples = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether environment lighting is to cast shadows.
        /// </summary>
        /// <value>
        ///   <c>true</c> if environment lighting is to cast shadows; otherwise, <c>false</c>.
        /// </value>
        public bool EnvironmentLightingShadows
        {
            get { return this.environmentLightingShadows; }
            set { this.environmentLightingShadows = value; }
        }

        /// <summary>
        /// Gets or sets priority of the rendering thread.
        /// </summary>
        /// <value>The priority of the rendering thread.</value>
        public ThreadPriority Priority
        {
            get { return this.priority; }
            set { this.priority = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether to enable panorama rendering.
        /// </summary>
        /// <value>
        ///   <c>true</c> if panorama rendering should be enabled; otherwise, <c>false</c>.
        /// </value>
        public bool Panorama
        {
            get { return this.panorama; }
            set { this.panorama = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether to override shadow settings of the visualisation.
        /// </summary>
        /// <value>
        ///   <c>true</c> if the shadow settings of the visualisation should be overridden; otherwise, <c>false</c>.
        /// </value>
        public bool OverrideShadowSettings
        {
            get { return this.overrideShadowSettings; }
            set { this.overrideShadowSettings = value; }
        }

        /// <summary>
        /// Gets or sets sample count of the shadow mask used in rendering.
        /// </summary>
        /// <value>Sample count of the shadow mask used in rendering.</value>
        public int ShadowSamples
        {
            get { return this.shadowSamples; }
            set { this.shadowSamples = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether shadow edges should be smoothed.
        /// </summary>
        /// <remarks>If <c>true</c>, it leads to smoother shadows but decreased performance.</remarks>
        public bool SmoothShadows
        {
            get { return this.smoothShadows; }
            set { this.smoothShadows = value; }
        }

        // methods

        /// <summary>
        /// Applies current settings to the specified renderer.
        /// </summary>
        /// <param name="renderer">The renderer.</param>
        public void ApplyToRenderer(IRendererImage renderer)
        {
            // Every stored field is pushed to the renderer except shadowSamples, which only
            // reaches it through the override rule below.
            renderer.AAMode = this.aaMode;
            renderer.AmbientOcclusion = this.ambientOcclusion;
            renderer.AmbientOcclusionIntensity = this.ambientOcclusionIntensity;
            renderer.AmbientOcclusionSamples = this.ambientOcclusionSamples;
            renderer.EnvironmentLighting = this.environmentLighting;
            renderer.EnvironmentLightingIntensity = this.environmentLightingIntensity;
            renderer.EnvironmentLightingSamples = this.environmentLightingSamples;
            renderer.EnvironmentLightingShadows = this.environmentLightingShadows;

            renderer.Priority = this.priority;
            renderer.Panorama = this.panorama;

            renderer.SmoothShadows = this.smoothShadows;
            // When the override is off, -1 is passed instead of the sample count; with the
            // override on and ShadowSamples at 25, the renderer receives 25.
            renderer.ShadowSampleCount = this.overrideShadowSettings ? this.shadowSamples : -1;
        }

        /// <summary>
        /// Copies settings to the destination.
        /// </summary>
        /// <param name="destination">Destination settings.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            // A null destination is a caller error, whereas a destination of another type is
            // silently ignored below.
            if (destination == null)
                throw new BaseArgumentNullException("destination");

            // Copying onto itself would be harmless but pointless, so it returns early.
            if (destination == this)
                return;

            // Only another RaytraceSettings can take these fields; other dialog data types are
            // left untouched without error.
            RaytraceSettings dest = destination as RaytraceSettings;
            if (dest == null)
                return;

            // Resolves to the private overload because dest is statically typed as
            // RaytraceSettings, not back to this override.
            this.CopyValuesTo(dest);
        }

        /// <summary>
        /// Adds a new dialog page to the container provided as an argument.
        /// </summary>
        /// <param name="args">Dialog page creation arguments.</param>
        /// <returns>>If a new dialog page has been added, return <c>true</c>; otherwise <c>false</c>.</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Returns false without adding a page when no creation arguments are supplied.
            if (args == null)
                return false;

            RaytraceSettingsPage page = new RaytraceSettingsPage();

            page.SetDataReference(this);
            page.ListImage = ResourceHelper.LoadBitmap("Brivelin.CyCore.Resources.Settings.Preview16.png");
            page.TreeImage = null;

            // The page nests under the given parent node when there is one, otherwise it goes at
            // the top level of the container.
            if (args.ParentPageNode != null)
                args.ParentPageNode.PageNodes.Add(page);
            else
                args.PageContainer.PageNodes.Add(page);

            return true;
        }

        /// <summary>
        /// Reads the default values as stored in the configuration.
        /// </summary>
        /// <param name="eventArgs">Reading defaults event arguments.</param>
        /// <returns>If the default values have been successfully read, return <c>true</c>; otherwise <c>false</c>.</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Unlike AddDialogPages, a null eventArgs is not checked and throws here.
            CyConfigCategory configCategory = eventArgs.ConfigCategory;
            if (configCategory == null)
                return false;

            // Keys must match those in WriteDefaults exactly, or saved values are never read back
            // and defaults are used instead.
            this.aaMode = configCategory.GetValue("AAPreviewMode", AntialiasMode.None);

            this.ambientOcclusion = configCategory.GetValue("AmbientOcclusion", false);
            this.ambientOcclusionIntensity = configCategory.GetValue("AmbientOcclusionIntensity", 0.75);
            this.ambientOcclusionSamples = configCategory.GetValue("AmbientOcclusionSamples", 10);

            this.environmentLighting = configCategory.GetValue("EnvironmentLighting", false);
            this.environmentLightingIntensity = configCategory.GetValue("EnvironmentLightingIntensity", 1.00);
            this.environmentLightingSamples = configCategory.GetValue("EnvironmentLightingSamples", 20);
            this.environmentLightingShadows = configCategory.GetValue("EnvironmentLightingShadows", true);

            this.priority = configCategory.GetValue("PreviewPriority", ThreadPriority.Normal);
            this.panorama = configCategory.GetValue("PreviewPanorama", false);

            this.overrideShadowSettings = configCategory.GetValue("OverrideShadowSettings", false);
            this.shadowSamples = configCategory.GetValue("ShadowSamples", 25);
            this.smoothShadows = configCategory.GetValue("SmoothShadows", false);

            return true;
        }

        /// <summary>
        /// Writes the default values to the configuration.
        /// </summary>
        /// <param name="eventArgs">Writing defaults event arguments.</param>
        /// <returns>If the default values have been successfully written, return <c>true</c>; otherwise <c>false</c>.</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory configCategory = eventArgs.ConfigCategory;
            if (configCategory == null)
                return false;

            configCategory.SetValue("AAPreviewMode", this.aaMode);
            
            configCategory.SetValue("AmbientOcclusion", this.ambientOcclusion);
            configCategory.SetValue("AmbientOcclusionIntensity", this.ambientOcclusionIntensity);
            configCategory.SetValue("AmbientOcclusionSamples", this.ambientOcclusionSamples);

            configCategory.SetValue("EnvironmentLighting", this.environmentLighting);
            configCategory.SetValue("EnvironmentLightingIntensity", this.environmentLightingIntensity);
            configCategory.SetValue("EnvironmentLightingSamples", this.environmentLightingSamples);
            configCategory.SetValue("EnvironmentLightingShadows", this.environmentLightingShadows);

            configCategory.SetValue("PreviewPriority", this.priority);
            configCategory.SetValue("PreviewPanorama", this.panorama);

            configCategory.SetValue("OverrideShadowSettings", this.overrideShadowSettings);
            configCategory.SetValue("ShadowSamples", this.shadowSamples);
            configCategory.SetValue("SmoothShadows", this.smoothShadows);

            // The result reports whether the configuration could be persisted, not just whether
            // values were set in memory.
            return configCategory.Configuration.PersistChanges();
        }

        /// <summary>
        /// Creates a new object that is a copy of the current instance.
        /// </summary>
        /// <returns>
        /// A new object that is a copy of this instance.
        /// </returns>
        public override object Clone()
        {
            return new RaytraceSettings(this);
        }

        /// <summary>
        /// Populates a <see cref="System.Runtime.Serialization.SerializationInfo"/> with the data needed to serialize the target object.
        /// </summary>
        /// <param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> to populate with data.</param>
        /// <param name="context">The destination for this serialization.</param>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            // save the required base object properties
            base.GetObjectData(info, context);
            // Key names must stay identical to those read in the deserialization constructor, or
            // saved data silently falls back to defaults.
            info.AddValue("AAPreviewMode", this.aaMode);

            info.AddValue("AmbientOcclusion", this.ambientOcclusion);
            info.AddValue("AmbientOcclusionIntensity", this.ambientOcclusionIntensity);
            info.AddValue("AmbientOcclusionSamples", this.ambientOcclusionSamples);

            info.AddValue("EnvironmentLighting", this.environmentLighting);
            info.AddValue("EnvironmentLightingIntensity", this.environmentLightingIntensity);
            info.AddValue("EnvironmentLightingSamples", this.environmentLightingSamples);
            info.AddValue("EnvironmentLightingShadows", this.environmentLightingShadows);

            info.AddValue("PreviewPriority", this.priority);
            info.AddValue("PreviewPanorama", this.panorama);

            info.AddValue("OverrideShadowSettings", this.overrideShadowSettings);
            info.AddValue("ShadowSamples", this.shadowSamples);
            info.AddValue("SmoothShadows", this.smoothShadows);
        }

        /// <summary>
        /// Field list must be kept in step with the constructors, GetObjectData and the
        /// configuration methods whenever a setting is added.
        /// </summary>
        private void CopyValuesTo(RaytraceSettings dest)
        {
            dest.aaMode = this.aaMode;

            dest.ambientOcclusion = this.ambientOcclusion;
            dest.ambientOcclusionIntensity = this.ambientOcclusionIntensity;
            dest.ambientOcclusionSamples = this.ambientOcclusionSamples;

            dest.environmentLighting = this.environmentLighting;
            dest.environmentLightingIntensity = this.environmentLightingIntensity;
            dest.environmentLightingSamples = this.environmentLightingSamples;
            dest.environmentLightingShadows = this.environmentLightingShadows;

            dest.priority = this.priority;
            dest.panorama = this.panorama;

            dest.overrideShadowSettings = this.overrideShadowSettings;
            dest.shadowSamples = this.shadowSamples;
            dest.smoothShadows = this.smoothShadows;
        }

        // data
        private AntialiasMode aaMode;

        private bool ambientOcclusion;
        private double ambientOcclusionIntensity;
        private int ambientOcclusionSamples;

        private bool environmentLighting;
        private double environmentLightingIntensity;
        private int environmentLightingSamples;
        private bool environmentLightingShadows;

        private ThreadPriority priority;
        private bool panorama;

        private bool overrideShadowSettings;
        private int shadowSamples;
        private bool smoothShadows;
    }
}
