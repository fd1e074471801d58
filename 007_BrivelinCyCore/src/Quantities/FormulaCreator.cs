namespace Brivelin.CyCore.Quantities
{
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.CySolid;

    /// <summary>
    /// Provides a factory to produce <see cref="Quantities.AreaResult"/>
    /// and <see cref="Quantities.VolumeResult"/> objects.
    /// </summary>
    public sealed class FormulaCreator
    {
        #region ctor/dtor

        /// <summary>
        /// Prevents a default instance of the <see cref="FormulaCreator"/> class from being created.
        /// </summary>
        private FormulaCreator()
        {
        }

        #endregion

        /// <summary>
        /// Holds the shared settings.
        /// </summary>
        private sealed class SettingsHolder
        {
            /// <summary>
            /// One instance of each settings object exists per process, created with the holder.
            /// Changes through Settings affect all later results.
            /// </summary>
            private readonly FormulaCreatorSettings formulaSettings = new FormulaCreatorSettings();
            private readonly Brivelin.CySolid.DissectionSettings dissectionSettings = new Brivelin.CySolid.DissectionSettings();

            public SettingsHolder()
            {
            }

            public FormulaCreatorSettings FormulaSettings
            {
                get
                {
                    return this.formulaSettings;
                }
            }

            public Brivelin.CySolid.DissectionSettings DissectionSettings
            {
                get
                {
                    return this.dissectionSettings;
                }
            }
        }

        /// <summary>
        /// Static readonly initialization runs once, in a thread-safe way, under CLR
        /// type-initialization rules.
        /// </summary>
        private static readonly SettingsHolder settingsHolder = new SettingsHolder();

        #region Properties

        /// <summary>
        /// Gets the used formula creator settings.
        /// </summary>
        public static FormulaCreatorSettings Settings
        {
            get
            {
                // Returns the live shared instance, not a copy, so callers change the global
                // settings directly.
                return settingsHolder.FormulaSettings;
            }
        }

        /// <summary>
        /// Gets the used dissection settings.
        /// </summary>
        public static DissectionSettings DissectionSettings
        {
            get
            {
                return settingsHolder.DissectionSettings;
            }
        }

        #endregion

        /// <summary>
        /// Creates an AreaResult result for a polygon.
        /// </summary>
        /// <param name="polygon">The polygon.</param>
        /// <returns>Result or null.</returns>
        public static AreaResult CreateAreaResult(Poly3Ex polygon)
        {
            // ensure valid polygon...
            if (Util.NearZero(polygon.Contours[0].Area) ||
                polygon.Contours[0].IsValid == false)
            {
                return null;
            }

            // Always dissected, because SetFormulas needs the dissection list.
            AreaResult result = new AreaResult(polygon, true);
            result.SetFormulas(settingsHolder.FormulaSettings);

            return result;
        }

        /// <summary>
        /// Creates an AreaResult result for a list of polygons.
        /// </summary>
        /// <param name="polygons">List of polygons.</param>
        /// <returns>Result or null.</returns>
        public static AreaResult CreateAreaResult(Poly3ExList polygons)
        {
            // ensure valid polygon...
            foreach (Poly3Ex polygon in polygons)
            {
                if (Util.NearZero(polygon.Contours[0].Area) ||
                    polygon.Contours[0].IsValid == false)
                {
                    return null;
                }
            }

            AreaResult result = new AreaResult(polygons, true);
            result.SetFormulas(settingsHolder.FormulaSettings);

            return result;
        }

        /// <summary>
        /// Creates a length result.
        /// </summary>
        /// <param name="polygon">The 3D polygon.</param>
        /// <returns>A LengthResult object.</returns>
        public static LengthResult CreateLengthResult(Poly3 polygon)
        {
            LengthResult result = new LengthResult(polygon);
            result.BuildFormula(settingsHolder.FormulaSettings);

            return result;
        }

        /// <summary>
        /// Creates a length result.
        /// </summary>
        /// <param name="polygons">List of 3D polygons.</param>
        /// <returns>A LengthResult object.</returns>
        public static LengthResult CreateLengthResult(Poly3List polygons)
        {
            LengthResult result = new LengthResult(polygons);
            result.BuildFormula(settingsHolder.FormulaSettings);

            return result;
        }

        /// <summary>
        /// Creates a VolumeResult result for a Solid.
        /// </summary>
        /// <param name="solid">Valid solid.</param>
        /// <returns>Result or null.</returns>
        public static VolumeResult CreateVolumeResult(Solid solid)
        {
            // Null or empty solids give null, not an empty result.
            if (solid == null || solid.IsEmpty)
            {
                return null;
            }

            VolumeResult result = new VolumeResult(solid, true);
            result.BuildFormula(settingsHolder.FormulaSettings);

            return result;
        }
     }
}
