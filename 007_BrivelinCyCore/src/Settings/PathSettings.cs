using System;
using System.Collections.Generic;


using Brivelin.DalraVel;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyCore.Settings
{
    /// <summary> 
    /// Contains settings of paths to material, object and texture trees.
    /// </summary>
    public class PathSettings : CyDialogData, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region Private Members

        /// <summary> 
        /// Directories that are to be loaded as material trees into the material explorer.
        /// </summary>
        private PathList m_materialPaths;

        /// <summary> 
        /// Directories that are to be loaded as object trees into the object explorer.
        /// </summary>
        private PathList m_objectPaths;

        /// <summary> 
        /// Directories that are to be loaded as texture trees into the texture explorer.
        /// </summary>
        private PathList m_texturePaths;

        #endregion

        #region Constructor
        /// <summary> 
        /// Initializes an instance of the PathSettings class. 
        /// </summary>
        public PathSettings()
        {
            // When the IO registry is ready, the lists are the registry's default path lists
            // themselves, so paths added here also appear in those lists.
            if (IOManager.IsInitialized)
            {
                m_materialPaths = IOManager.IORegistry[CyFileType.Material].DefaultPaths;
                m_objectPaths = IOManager.IORegistry[CyFileType.Object].DefaultPaths;
                m_texturePaths = IOManager.IORegistry[CyFileType.Texture].DefaultPaths;
            }
            else
            {
                // Without the IO registry the lists start empty.
                m_materialPaths = new PathList();
                m_objectPaths = new PathList();
                m_texturePaths = new PathList();
            }
        }

        /// <summary> 
        /// Initializes an instance of the PathSettings class. 
        /// </summary>
        /// <param name="source">The source of the copy.</param> 
        public PathSettings(PathSettings source) : base(source)
        {
            // Fresh lists are created before copying, so the clone never shares a list with the
            // source or the registry.
            m_materialPaths = new PathList();
            m_objectPaths = new PathList();
            m_texturePaths = new PathList();

            // CopyTo clears each destination list and adds clones of every item.
            source.CopyTo(this);
        }

        #endregion

        #region Properties
        /// <summary> 
        /// Gets Directories that are to be loaded as material trees into the 
        /// material explorer
        /// </summary>
        public PathList MaterialPaths
        {
            get
            {
                return m_materialPaths;
            }
        }

        /// <summary> 
        /// Gets Directories that are to be loaded as object trees into the
        /// object explorer
        /// </summary>
        public PathList ObjectPaths
        {
            get
            {
                return m_objectPaths;
            }
        }

        /// <summary> 
        /// Gets Directories that are to be loaded as texture trees into the
        /// texture explorer.
        /// </summary>
        public PathList TexturePaths
        {
            get
            {
                return m_texturePaths;
            }
        }

        #endregion

        #region Methods
        /// <summary>
        /// Same contract as the grid settings: null throws, self or a foreign type is ignored.
        /// </summary>
        override public void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("PathSettings_CopyValuesTo_nullArgMsg");
            }

            if (destination == this)
            {
                return;
            }

            PathSettings dest = destination as PathSettings;
            if (dest == null)
            {
                return;
            }

            CopyTo(dest);
        }

        /// <summary>
        /// Creates the pages for the path settings.
        /// </summary>
        /// <param name="args">Container in which the dialog pages
        /// are placed.</param>
        /// <returns>Whether the method succeeded. 
        /// Otherwise it returns false.</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            if (args == null)
            {
                return false;
            }

            PathSettingsPage page = new PathSettingsPage();
            page.SetDataReference(this);
            page.ListImage = ResourceHelper.LoadBitmap("PathSettingsPageList.bmp");
            page.TreeImage = null;

            // The page goes under the parent node when given, otherwise at the container's top
            // level.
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
            bool success = true;

            CyConfigCategory cat = eventArgs.ConfigCategory;

            if (cat == null)
            {
                return false;
            }

            // Options are numbered from 0 without gaps; reading a kind stops at the first missing
            // index, so MaterialPath0 and MaterialPath2 without MaterialPath1 loads only index 0.
            CyConfigOption opt = null;
            int i = 0;

            // Paths are appended to what the lists already hold; nothing is cleared first.
            while ((opt = cat.Options["MaterialPath" + i]) != null)
            {
                // An option present with a null value is skipped but still advances the index.
                if (opt.Value != null)
                {
                    MaterialPaths.AddPath((string)opt.Value);
                }
                i++;
            }

            i = 0;

            // Object paths use the same numbering scheme, restarted at 0.
            while ((opt = cat.Options["ObjectPath" + i]) != null)
            {
                if (opt.Value != null)
                {
                    int r = ObjectPaths.AddPath((string)opt.Value);
                }
                i++;
            }

            i = 0;

            // Texture paths use the same numbering scheme, restarted at 0.
            while ((opt = cat.Options["TexturePath" + i]) != null)
            {
                if (opt.Value != null)
                {
                    int r = TexturePaths.AddPath((string)opt.Value);
                }
                i++;
            }

            return success;
        }

        /// <summary>
        /// Writes the settings into Brivelin.config.
        /// </summary>
        /// <param name="eventArgs">Method parameters.</param>
        /// <returns>Whether the operation succeeded. 
        /// Otherwise it returns false.</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool success = true;

            CyConfigCategory cat = eventArgs.ConfigCategory;

            if (cat == null)
            {
                return false;
            }

            // Every option in the category is removed first, so saved numbering starts fresh and
            // no stale higher index remains.
            cat.Options.Clear();

            int i = 0;

            // Write material paths
            foreach (PathListItem pathItem in MaterialPaths)
            {
                // Read-only entries are never written, so only user-added paths are stored.
                if (pathItem.IsReadOnly == false)
                {
                    // The second indexer argument asks for the option to be created when absent.
                    CyConfigOption opt = cat.Options["MaterialPath" + i, true];
                    if (opt != null)
                    {
                        // The index advances only when a path was written, keeping the saved
                        // numbers contiguous for ReadDefaults.
                        if (opt.Value != null)
                        {
                            opt.Value = (string)pathItem.Path;
                            i++;
                        }
                    }
                }
            }

            // Each path kind has its own index range starting at 0.
            i = 0;

            foreach (PathListItem pathItem in ObjectPaths)
            {
                if (pathItem.IsReadOnly == false)
                {
                    CyConfigOption opt = cat.Options["ObjectPath" + i, true];
                    if (opt != null)
                    {
                        if (opt.Value != null)
                        {
                            opt.Value = (string)pathItem.Path;
                            i++;
                        }
                    }
                }
            }

            i = 0;

            foreach (PathListItem pathItem in TexturePaths)
            {
                if (pathItem.IsReadOnly == false)
                {
                    CyConfigOption opt = cat.Options["TexturePath" + i, true];
                    if (opt != null)
                    {
                        if (opt.Value != null)
                        {
                            opt.Value = (string)pathItem.Path;
                            i++;
                        }
                    }
                }
            }

            // Success depends only on persisting the configuration.
            success = cat.Configuration.PersistChanges();

            return success;
        }

        /// <summary>
        /// Returns a deep copy of this object. 
        /// </summary>
        public override object Clone()
        {
            return new PathSettings(this);
        }

        /// <summary>
        /// Copies this instance's values to another object.
        /// </summary>
        /// <param name="dest">Object to receive values.</param>
        private void CopyTo(PathSettings dest)
        {
            // Each list is cleared and refilled with cloned items, so edits to the destination's
            // items do not reach this instance.
            if (dest != null)
            {
                // Copy material paths
                dest.MaterialPaths.Clear();

                foreach (PathListItem PathItem in MaterialPaths)
                {
                    int r = dest.MaterialPaths.Add((PathListItem)PathItem.Clone());
                }

                // Copy object paths
                dest.ObjectPaths.Clear();

                foreach (PathListItem PathItem in ObjectPaths)
                {
                    dest.ObjectPaths.Add((PathListItem)PathItem.Clone());
                }

                // Copy texture paths
                dest.TexturePaths.Clear();

                foreach (PathListItem PathItem in TexturePaths)
                {
                    int r = dest.TexturePaths.Add((PathListItem)PathItem.Clone());
                }
            }
        }
        #endregion
    }
}
