using System;
using System.Collections.Generic;

using System.Drawing;

using Brivelin.DalraVel;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyMath;

namespace Brivelin.CyCore.Settings
{
    /// <summary> 
    /// Contains settings for grids. 
    /// </summary>
    public class GridSettings : CyDialogData, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region Members

        /// <summary> Determines wheter the grid is allowed. </summary>
        private bool m_enabled;
        /// <summary> Size of the grid. </summary>
        private float m_gridSize;

        /// <summary> Determines whether the radial grid is enabled. </summary>
        private bool m_radialGridEnabled;
        /// <summary> The radial division in radians. </summary>
        private double m_radialDivision;
        /// <summary> Determines whether the radial grid is drawn in length divsions. </summary>
        private bool m_radialLengthDivision;
        /// <summary> Determines whether the radial division lines of the radial projection
        /// should be projected onto the reference point. </summary>
        private bool m_radialProjectPoint;

        #endregion

        #region Constructor

        /// <summary> 
        /// Initializes an instance of the GridSettings class. 
        /// </summary>
        public GridSettings()
        {
            // Defaults match the fallbacks in ReadDefaults for the enable flag and grid size, so a
            // fresh instance and one read from an empty category start with the same grid.
            m_enabled = true;
            m_gridSize = 0.5F;

            m_radialGridEnabled = false;
            // The division is kept in radians; 15 degrees is stored as about 0.2618.
            m_radialDivision = Util.DegreesToRadians(15);

            m_radialLengthDivision = false;
            m_radialProjectPoint = true;
        }

        /// <summary> 
        /// Initializes an instance of the GridSettings class. 
        /// </summary>
        /// <param name="source">The source of the copy.</param>
        public GridSettings(GridSettings source) : base(source)
        {
            // The base constructor runs first, then CopyTo overwrites every grid field with the
            // source's values, so nothing set by the default initializers survives.
            source.CopyTo(this);
        }

        #endregion

        #region Properties

        /// <summary> 
        /// Gets or sets whether the grid is allowed. 
        /// </summary>
        public bool Enabled
        {
            get
            {
                return m_enabled;
            }
            set
            {
                m_enabled = value;
            }
        }

        /// <summary> 
        /// the size of the grid. 
        /// </summary>
        public float GridSize
        {
            get
            {
                return m_gridSize;
            }
            set
            {
                m_gridSize = value;
            }
        }

        /// <summary> 
        /// Gets or sets whether the radial grid is enabled. 
        /// </summary>
        public bool RadialGridEnabled
        {
            get
            {
                return m_radialGridEnabled;
            }
            set
            {
                m_radialGridEnabled = value;
            }
        }

        /// <summary> 
        /// the size of the radial division. 
        /// </summary>
        public double RadialDivision
        {
            get
            {
                return m_radialDivision;
            }
            set
            {
                m_radialDivision = value;
            }
        }

        /// <summary> 
        /// Gets or sets whether the radial projection lines are projected onto the
        /// construction point. 
        /// </summary>
        public bool RadialProjectPoint
        {
            get
            {
                return m_radialProjectPoint;
            }
            set
            {
                m_radialProjectPoint = value;
            }
        }

        /// <summary> 
        /// Gets or sets whether the radial grid is drawn in length divisions. 
        /// </summary>
        public bool RadialLengthDivision
        {
            get
            {
                return m_radialLengthDivision;
            }
            set
            {
                m_radialLengthDivision = value;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Copies only when the destination is another GridSettings; copying onto itself or onto a
        /// different data type returns silently, while a null destination throws.
        /// </summary>
        override public void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("GridSettings_CopyValuesTo_nullArgMsg");
            }

            // Copying onto itself has nothing to change, so it returns before any field is
            // touched.
            if (destination == this)
            {
                return;
            }

            GridSettings dest = destination as GridSettings;
            // A destination of another dialog data type is ignored rather than treated as an
            // error.
            if (dest == null)
            {
                return;
            }

            CopyTo(dest);
        }

        /// <summary>
        /// Creates the pages for the grid settings.
        /// </summary>
        /// <param name="args">Container in which the dialog pages are placed.</param>
        /// <returns>Whether the method succeeded. Otherwise it returns false.</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            if (args == null)
            {
                return false;
            }

            // The page keeps a reference to this instance, so its edits write straight into these
            // settings.
            GridSettingsPage page = new GridSettingsPage();
            page.SetDataReference(this);
            page.ListImage = ResourceHelper.LoadBitmap("GridSettingsPageList.bmp");
            page.TreeImage = null;

            // The page is nested under a parent node when one is given; otherwise it goes at the
            // top level of the container.
            if (args.ParentPageNode != null)
            {
                CyPageNode node = args.ParentPageNode.PageNodes.Add(page);
            }
            else
            {
                CyPageNode node = args.PageContainer.PageNodes.Add(page);
            }

            return true;
        }

        /// <summary>
        /// Reads defaults from Brivelin.config.
        /// </summary>
        /// <param name="eventArgs">Method parameters.</param>
        /// <returns>Whether the operation succeeded. 
        /// Otherwise it returns false.</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // eventArgs itself is not checked, so a null argument throws here; only a missing
            // category returns false.
            CyConfigCategory cat = eventArgs.ConfigCategory;

            if (cat == null)
            {
                return false;
            }

            // Each key falls back to the same default as the constructor when it is absent from
            // the configuration.
            m_enabled = (bool)cat.GetValue<bool>("EnableGrid", true);
            m_gridSize = (float)cat.GetValue<float>("GridSize", 0.5F);

            //radial
            m_radialGridEnabled = (bool)cat.GetValue<bool>("RadialGrid.EnableGridLines", false);
            // The division is stored as given and read back unconverted.
            m_radialDivision = (double)cat.GetValue<double>("RadialGrid.Division", Util.DegreesToRadians(15));
            m_radialLengthDivision = (bool)cat.GetValue<bool>("RadialGrid.EnableLengthDivision", false);
            m_radialProjectPoint = (bool)cat.GetValue<bool>("RadialGrid.ProjectPoint", true);

            return true;
        }

        /// <summary>
        /// Writes the settings into Brivelin.config.
        /// </summary>
        /// <param name="eventArgs">Method parameters.</param>
        /// <returns>Whether the operation succeeded. 
        /// Otherwise it returns false.</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory cat = eventArgs.ConfigCategory;

            if (cat == null)
            {
                return false;
            }

            // Key names must stay identical to those in ReadDefaults, or saved values are not
            // found on the next read.
            cat.SetValue("EnableGrid", m_enabled);
            cat.SetValue("GridSize", m_gridSize);

            //radial
            cat.SetValue("RadialGrid.EnableGridLines", m_radialGridEnabled);
            cat.SetValue("RadialGrid.Division", m_radialDivision);
            cat.SetValue("RadialGrid.EnableLengthDivision", m_radialLengthDivision);
            cat.SetValue("RadialGrid.ProjectPoint", m_radialProjectPoint);

            // The result reports whether the configuration could be persisted, not whether the
            // values changed.
            return cat.Configuration.PersistChanges();
        }

        /// <summary>
        /// Returns a deep copy of this object. 
        /// </summary>
        public override object Clone()
        {
            // All fields are value types, so the copy constructor yields a fully independent
            // instance.
            return new GridSettings(this);
        }

        /// <summary>
        /// Copies this instance's values to another object.
        /// </summary>
        /// <param name="dest">Object to receive values.</param>
        private void CopyTo(GridSettings dest)
        {
            // Every field must be listed here; a field added to the class but not here is lost on
            // Clone and CopyValuesTo.
            dest.m_enabled = this.m_enabled;
            dest.m_gridSize = this.m_gridSize;
            dest.m_radialGridEnabled = this.m_radialGridEnabled;
            dest.m_radialDivision = this.m_radialDivision;
            dest.m_radialLengthDivision = this.m_radialLengthDivision;
            dest.m_radialProjectPoint = this.m_radialProjectPoint;
        }
        #endregion
    }
}
