/*
 * Keeps a tree of hatch category nodes built from two configuration stores, a standard one opened
 * as a resource and a user one, and writes the tree back to both. The constructor creates the root
 * and loads both stores. ReadDatabase rebuilds the standard branch first and then puts the user
 * branch ahead of it. WriteDatabase empties both stores and refills them from the tree, routing
 * each top-level node by its IsUser flag. In both directions, a category with options holds a
 * node's hatch data, and a category without options stands for a child node.
 */
using System;
using System.Collections.Generic;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    public class CustomHatchDatabase
    {
        /// <summary>
        /// Root shared by every read and write; it is created once, and reloads replace only its
        /// children.
        /// </summary>
        private readonly CHatchCategoryTreeNode rootCategoryTreeNode;
        public CustomHatchDatabase()
        {
            // The root has no parent, and its own hatch category is never written by
            // WriteDatabase, which starts from the root's children.
            rootCategoryTreeNode = new CHatchCategoryTreeNode(ResourceHelper.GetString("CustomHatch.Database.RootCategory"));
            // Loading here makes a new database usable at once; a failure is logged and leaves the
            // tree empty or partly filled.
            ReadDatabase();
        }

        internal CHatchCategoryTreeNode RootCategoryTreeNode
        {
            get
            {
                return rootCategoryTreeNode;
            }
        }

        internal CustomHatchCategory RootHatchCategory
        {
            get { return rootCategoryTreeNode.CHatchCategory; }
        }

        internal CHDirectory RootDirectory
        {
            get { return new CHDirectory(rootCategoryTreeNode); }
        }

        #region Connection

        public void ReadDatabase()
        {
            // Reads the standard store before the user store, which the user step relies on to
            // place its nodes ahead of the standard ones.
            ReadDatabase(CustomHatchFile.all);
        }

        public void ReadDatabase(CustomHatchFile cHatchFile)
        {
            try
            {
                Brivelin.PrilaZo.Configuration.CyConfig cHatchCfgStd = null;
                Brivelin.PrilaZo.Configuration.CyConfig cHatchCfgUser = null;
                // For all or standard, the tree is cleared and the resource-backed categories are
                // appended under the root in stored order.
                if (CustomHatchFile.all == cHatchFile || CustomHatchFile.standard == cHatchFile)
                {
                    cHatchCfgStd = new Brivelin.PrilaZo.Configuration.CyConfig("Brivelin.CyGUI.CustomHatchStd", false, Brivelin.PrilaZo.Configuration.CyConfigStorageType.Resource);
                    if (null != cHatchCfgStd)
                    {
                        if (cHatchCfgStd.Categories.Count > 0)
                        {
                            // The tree is cleared only when the standard store holds categories. A
                            // user-only reload leaves the standard nodes in place and replaces the
                            // user branch.
                            rootCategoryTreeNode.Nodes.Clear();
                            ReadCategoryFromConfig(cHatchCfgStd.Categories, rootCategoryTreeNode, false);
                        }
                    }
                }
                if (CustomHatchFile.all == cHatchFile || CustomHatchFile.user == cHatchFile)
                {
                    cHatchCfgUser = new Brivelin.PrilaZo.Configuration.CyConfig("Brivelin.CyGUI.CustomHatchUsr", true);
                    // An empty user store gets one category named by the user root resource
                    // string, so the user branch has a top-level node even on first use.
                    if (cHatchCfgUser.Categories.Count < 1)
                    {
                        Brivelin.PrilaZo.Configuration.CyConfigCategory newCategory = new Brivelin.PrilaZo.Configuration.CyConfigCategory(ResourceHelper.GetString("CustomHatch.User.RootName"), ResourceHelper.GetString("CustomHatch.User.RootName"));
                        int newIndex = cHatchCfgUser.Categories.Add(newCategory);
                    }
                    if (null != cHatchCfgUser)
                    {
                        if (cHatchCfgUser.Categories.Count > 0)
                        {
                            // Separate UserMenu from Standard Menus at the Beginning
                            RemoveUserNodes();
                            ReadCategoryFromConfig(cHatchCfgUser.Categories, rootCategoryTreeNode, true);
                            // Nodes[0] is the first user node because user categories were
                            // inserted from index 0; its whole subtree is expanded.
                            SetExpanded(rootCategoryTreeNode.Nodes[0], true);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // A failure in either store is logged by stack trace only and swallowed, so
                // callers get no signal and the tree keeps what was loaded before the error.
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
            }
        }

        /// <summary>
        /// Collecting the kept nodes first avoids changing Nodes while enumerating it. Only
        /// top-level children are checked, and each kept node takes its subtree with it in the
        /// original order.
        /// </summary>
        private void RemoveUserNodes()
        {
            List<CHatchCategoryTreeNode> keptNodes = new List<CHatchCategoryTreeNode>();
            foreach (CHatchCategoryTreeNode currentNode in rootCategoryTreeNode.Nodes)
            {
                if (!currentNode.IsUser)
                {
                    keptNodes.Add(currentNode);
                }
            }
            rootCategoryTreeNode.Nodes.Clear();
            foreach (CHatchCategoryTreeNode keptNode in keptNodes)
            {
                rootCategoryTreeNode.Nodes.Add(keptNode);
            }
        }

        /// <summary>
        /// A null node ends that branch. Because each recursive call has its own try, an error in
        /// one subtree is logged there and the remaining siblings are still visited.
        /// </summary>
        private void SetExpanded(CHatchCategoryTreeNode chatchTN, bool expand)
        {
            try
            {
                if (null == chatchTN)
                {
                    return;
                }
                chatchTN.Expanded = true;
                if (expand)
                {
                    foreach (CHatchCategoryTreeNode currentNode in chatchTN.Nodes)
                    {
                        SetExpanded(currentNode, expand);
                    }
                }
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
            }
        }

        /// <summary>
        /// A category with options is hatch data and is read into CHatchCatTN's own hatch category
        /// rather than into a new node. A category without options becomes a child node, and its
        /// subcategories are read recursively. Example with insert true: stored user categories A
        /// and B, with existing standard children S1 and S2, give A, B, S1, S2.
        /// </summary>
        private void ReadCategoryFromConfig(Brivelin.PrilaZo.Configuration.CyConfigCategoryCollection cConfiguration, CHatchCategoryTreeNode CHatchCatTN, bool insert)
        {
            // Advances only when a node is inserted, so categories that hold options do not shift
            // the insert position.
            int insertIndex = 0;
            foreach (Brivelin.PrilaZo.Configuration.CyConfigCategory currentCategory in cConfiguration)
            {
                if (currentCategory.Options.Count > 0)
                {
                    bool read = CHatchCatTN.CHatchCategory.ReadFromConfig(currentCategory);
                }
                else
                {
                    CHatchCategoryTreeNode chatchCatTN = new CHatchCategoryTreeNode(currentCategory.ItemName, CHatchCatTN);
                    if (insert)
                    {
                        // Inserting at the front keeps top-level user categories in their
                        // stored order. The caller passes false for deeper levels, so those
                        // keep their order.
                        CHatchCatTN.Nodes.Insert(insertIndex++, chatchCatTN);
                    }
                    else
                    {
                        CHatchCatTN.Nodes.Add(chatchCatTN);
                    }

                    ReadCategoryFromConfig(currentCategory.Categories, chatchCatTN, false);
                }
            }
        }

        /// <summary>
        /// Writes the top level of the tree. Each root child goes to the user collection when
        /// IsUser is true and to the standard collection otherwise, and it is skipped when that
        /// collection is null. Its category is fetched by node name with the flag true before the
        /// subtree goes to the two-argument overload.
        /// </summary>
        private static void WriteCatToSource(Brivelin.PrilaZo.Configuration.CyConfigCategoryCollection cConfigurationUser, Brivelin.PrilaZo.Configuration.CyConfigCategoryCollection cConfigurationStd, CHatchCategoryTreeNode CHatchCatTN)
        {
            foreach (CHatchCategoryTreeNode currentTreeNode in CHatchCatTN.Nodes)
            {
                Brivelin.PrilaZo.Configuration.CyConfigCategory cConfigurationCategory = null;
                if (!currentTreeNode.IsUser)
                {
                    if (null == cConfigurationStd)
                    {
                        continue;
                    }
                    else
                    {
                        cConfigurationCategory = cConfigurationStd[currentTreeNode.Name, true];
                    }
                }
                else
                {
                    if (null == cConfigurationUser)
                    {
                        continue;
                    }
                    else
                    {
                        cConfigurationCategory = cConfigurationUser[currentTreeNode.Name, true];
                    }
                }

                CustomHatchDatabase.WriteCatToSource(cConfigurationCategory.Categories, currentTreeNode);
            }
        }

        /// <summary>
        /// Writes depth first. Each child's subtree goes into the category named after the child,
        /// and then this node's hatch category is written into a category named after the hatch
        /// category's Name within the same collection. This mirrors ReadCategoryFromConfig, which
        /// reads such an option-holding category back into the node whose collection contains it.
        /// </summary>
        private static void WriteCatToSource(Brivelin.PrilaZo.Configuration.CyConfigCategoryCollection cConfiguration, CHatchCategoryTreeNode CHatchCatTN)
        {
            foreach (CHatchCategoryTreeNode currentTreeNode in CHatchCatTN.Nodes)
            {
                CustomHatchDatabase.WriteCatToSource(cConfiguration[currentTreeNode.Name, true].Categories, currentTreeNode);
            }
            if (null != CHatchCatTN)
            {
                if (null != CHatchCatTN.CHatchCategory)
                {
                    Brivelin.PrilaZo.Configuration.CyConfigCategory parent = cConfiguration[CHatchCatTN.CHatchCategory.Name, true];
                    CHatchCatTN.CHatchCategory.WriteToConfig(parent);
                }
            }
        }

        public void WriteDatabase()
        {
            WriteDatabase(CustomHatchFile.all);
        }
        /// <summary>
        /// Both stores are emptied and refilled from the tree while SuppressPersistence is set, and
        /// any pending changes are then persisted explicitly in the finally block.
        /// </summary>
        public void WriteDatabase(CustomHatchFile cHatchFile)
        {
            Brivelin.PrilaZo.Configuration.CyConfig cHatchCfgStd = null;
            Brivelin.PrilaZo.Configuration.CyConfig cHatchCfgUser = null;
            // Set only after the whole tree has been written. If writing throws, it stays false
            // and neither store is persisted here, so a half-rebuilt store is not saved by this
            // method.
            bool rebuilt = false;
            try
            {
                cHatchCfgStd = new Brivelin.PrilaZo.Configuration.CyConfig("Brivelin.CyGUI.CustomHatchStd", false, Brivelin.PrilaZo.Configuration.CyConfigStorageType.Resource);
                cHatchCfgUser = new Brivelin.PrilaZo.Configuration.CyConfig("Brivelin.CyGUI.CustomHatchUsr", true);

                Brivelin.PrilaZo.Configuration.CyConfigCategoryCollection cConfigurationStd = null;
                Brivelin.PrilaZo.Configuration.CyConfigCategoryCollection cConfigurationUsr = null;
                if (null != cHatchCfgStd)
                {
                    cHatchCfgStd.Categories.Clear();
                    cHatchCfgStd.SuppressPersistence = true;
                    cConfigurationStd = cHatchCfgStd.Categories;
                }
                if (null != cHatchCfgUser)
                {
                    cHatchCfgUser.Categories.Clear();
                    cHatchCfgUser.SuppressPersistence = true;
                    cConfigurationUsr = cHatchCfgUser.Categories;
                }

                WriteCatToSource(cConfigurationUsr, cConfigurationStd, rootCategoryTreeNode);
                rebuilt = true;
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
            }
            finally
            {
                // Suppression is lifted in finally so an exception does not leave a store
                // suppressed; the PersistChanges results are not passed to the caller.
                if (null != cHatchCfgStd)
                {
                    cHatchCfgStd.SuppressPersistence = false;
                    if (rebuilt && cHatchCfgStd.HasUnpersistedChanges)
                    {
                        bool persisted = cHatchCfgStd.PersistChanges();
                    }
                }
                if (null != cHatchCfgUser)
                {
                    cHatchCfgUser.SuppressPersistence = false;
                    if (rebuilt && cHatchCfgUser.HasUnpersistedChanges)
                    {
                        cHatchCfgUser.PersistChanges();
                    }
                }
            }
        }
        #endregion
    }
}
