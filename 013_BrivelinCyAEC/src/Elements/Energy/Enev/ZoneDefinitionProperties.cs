/*
 * Holds zone definitions grouped per energy norm, plus two indices that pick a current norm and a
 * current zone. A new instance is seeded by Init with two norms, DIN 4108 and DIN 18599, each
 * holding a heated and an unheated zone. ValidateAndIsRedevelop restores that seed when the stored
 * list has fewer than two norms or a norm without zones. The list and both indices are carried
 * through binary serialization, the copy constructor and CopyValuesTo, and a configuration tree
 * that ReadDefaults and WriteDefaults walk in the same nested norm-then-zone layout. Lookups by
 * zone ID scan every norm's zones and return the first match.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Diagnostics.CodeAnalysis;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using System.Drawing;

namespace Brivelin.CyAEC.Elements.Energy.Enev


{
    /// <summary>
    /// Properties holding the zone definitions for each energy norm.
    /// </summary>
    [Serializable()]
    public class ZoneDefinitionProperties : AECProperties, ICyDialogPageProvider, ICloneable, ISerializable, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Public fields that are not checked against the list here; ValidateAndIsRedevelop sets
        /// both back to 0 whenever it rebuilds the list.
        /// </summary>
        public int currentNormIndex = 0;
        public int currentZoneIndex = 0;

        /// <summary>
        /// Starts as an empty list so that Init, run from the first constructor, seeds it; the
        /// ZoneNormList setter can later replace it with any list, including null.
        /// </summary>
        private BaseList<ZoneDataNorm> zoneNormList = new BaseList<ZoneDataNorm>();

        #region data management
        ///<summary>
        ///
        /// Constructor
        ///
        ///</summary>
        ///
        ///<param name="baseObjTyp">
        ///    Object type of the properties.
        ///</param>
        ///<param name="subType">
        ///    Sub type of the properties.
        ///</param>
        public ZoneDefinitionProperties(Type baseObjTyp, int subType) :
            base(baseObjTyp, subType)
        {
            // The result is not checked; if Init throws, only the stack trace is logged and the
            // instance keeps whatever norms were added before the failure.
            bool res = Init();
        }
        public ZoneDefinitionProperties(ZoneDefinitionProperties source) :
            base(source)
        {
            // Init is not called on this path, so a clone's norm list comes from the source
            // instead of the default seed.
            CopyValuesFrom(source);
        }
        protected ZoneDefinitionProperties(SerializationInfo info, StreamingContext context) :
            base(info, context)
        {
            // Uses the key written by GetObjectData; if the stored object is not a
            // BaseList<ZoneDataNorm>, the as cast leaves the list null.
            ZoneNormList = info.GetValue("ZoneNormList", typeof(BaseList<ZoneDataNorm>)) as BaseList<ZoneDataNorm>;
            // Streams written without the two index entries make GetValue throw; the catch then
            // keeps both indices at 0.
            try
            {
                currentNormIndex = (int)info.GetValue("currentNormIndex", typeof(int));
                currentZoneIndex = (int)info.GetValue("currentZoneIndex", typeof(int));
            }
            catch
            {
                // Nothing - old version
            }
        }

        /// <summary>
        /// Returns true at once when more than one norm is already present; the callers in this
        /// class run it on a new instance or right after clearing the list. On any exception it
        /// logs the stack trace and returns false.
        /// </summary>
        private bool Init()
        {
            try
            {
                if (this.zoneNormList == null) this.zoneNormList = new BaseList<ZoneDataNorm>();
                if (this.zoneNormList.Count > 1) return true;

                // Order matters: DIN_4108 becomes entry 0 and DIN_18599 entry 1, so after a reset
                // currentNormIndex 0 refers to the DIN_4108 norm.
                ZoneDataNorm norm = new ZoneDataNorm();
                norm.EnergieNorm = ZoneDataNorm.eEnergyNorm.DIN_4108;

                ZoneDataSet set = new ZoneDataSet();
                set.Name = ResourceHelper.GetString("Staticui.ENEV_ZONE_HEATED");
                set.IsCellar = false;
                set.IsUnheated = false;
                // Every seeded zone gets a new Guid, so GetZoneDataByGuid can tell the two heated
                // zones apart even though they share a name.
                set.ZoneID = Guid.NewGuid();
                // Alpha 100 of 255 makes this fill semi-transparent, while Color.LightBlue used
                // for the unheated zones is fully opaque.
                set.ZoneColor = Color.FromArgb(100, 255, 150, 150);
                norm.ZoneList.Add(set);

                set = new ZoneDataSet();
                set.Name = ResourceHelper.GetString("Staticui.ENEV_ZONE_COLD");
                set.IsCellar = false;
                set.IsUnheated = true;
                set.ZoneID = Guid.NewGuid();
                set.ZoneColor = Color.LightBlue;
                norm.ZoneList.Add(set);

                this.zoneNormList.Add(norm);

                norm = new ZoneDataNorm();
                norm.EnergieNorm = ZoneDataNorm.eEnergyNorm.DIN_18599;

                set = new ZoneDataSet();
                set.Name = ResourceHelper.GetString("Staticui.ENEV_ZONE_HEATED");
                set.IsCellar = false;
                set.IsUnheated = false;
                set.ZoneColor = Color.FromArgb(100, 255, 150, 150);
                set.ZoneID = Guid.NewGuid();
                norm.ZoneList.Add(set);
                set = new ZoneDataSet();

                // Unlike the DIN_4108 unheated zone, this one uses a different resource name and
                // is marked as a cellar.
                set.Name = ResourceHelper.GetString("Staticui.ENEV_ZONE_COLD2");
                set.IsCellar = true;
                set.IsUnheated = true;
                set.ZoneColor = Color.LightBlue;
                set.ZoneID = Guid.NewGuid();
                norm.ZoneList.Add(set);

                this.zoneNormList.Add(norm);
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }
        /// <summary>
        /// Writes the element's serialization info
        /// </summary>
        ///
        /// <param name="info">Serialization information</param>
        /// <param name="context">Streaming context</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The three keys must match those read by the serialization constructor.
            base.GetObjectData(info, context);
            info.AddValue("ZoneNormList", this.zoneNormList);
            info.AddValue("currentNormIndex", this.currentNormIndex);
            info.AddValue("currentZoneIndex", this.currentZoneIndex);
        }
        /// <summary>
        /// Clones the element
        /// </summary>
        public override object Clone()
        {
            return new ZoneDefinitionProperties(this);
        }
        private static void CopyTo(ZoneDefinitionProperties dest, ZoneDefinitionProperties source)
        {
            // The destination gets its own new list object, so later additions or removals on
            // either list do not affect the other; the entries are filled by the list's
            // CopyValuesTo.
            dest.zoneNormList = new BaseList<ZoneDataNorm>();
            source.zoneNormList.CopyValuesTo(dest.zoneNormList);
            dest.currentZoneIndex = source.currentZoneIndex;
            dest.currentNormIndex = source.currentNormIndex;
        }
        [SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId="1", Justification="Points to same code and is checked!")]
        public override void CopyValuesTo(CyDialogData destination)
        {
            // Null throws, the same instance returns without work, and a destination of another
            // type throws.
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }
            if (destination == this)
            {
                return;
            }

            // A destination of a different type yields null and is rejected by the null check.
            ZoneDefinitionProperties zoneDefProp = destination as ZoneDefinitionProperties;
            if (zoneDefProp == null)
            {
                throw new BaseArgumentException("destination is of invalid type; Should be of type property",
                "destination");
            }

            // Base values are copied first, then the norm list and both indices.
            base.CopyValuesTo(destination);
            ZoneDefinitionProperties.CopyTo(zoneDefProp, this);
        }

        /// <summary>
        /// Adds the element dialog pages for display in the property dialog
        /// </summary>
        /// <param name="args">The custom event arg</param>
        /// <returns>True if successful, otherwise false</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // No pages are added here; the adding and added events fire in that order with the
            // same arguments so handlers can add pages. The method always returns true.
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);

            FireAddingDialogPages(eventArgs);
            FireAddedDialogPages(eventArgs);

            return true;
        }

        /// <summary>
        /// Read the element default values
        /// </summary>
        /// <param name="eventArgs">The custom event args</param>
        /// <returns>True if successful, otherwise false</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                // Expected layout: one subcategory per norm holding the index options and a Norm
                // option, and inside it one subcategory per zone. The index options are read from
                // each norm subcategory, so the last one that has a value wins; WriteDefaults
                // writes the same indices into every norm subcategory.
                CyConfigCategory category = eventArgs.ConfigCategory;
                if (category != null)
                {

                    // The list is replaced before reading, so a category with no subcategories
                    // leaves it empty, which ValidateAndIsRedevelop then turns back into the seed.
                    this.ZoneNormList = new BaseList<ZoneDataNorm>();

                    foreach (CyConfigCategory cat1 in category.Categories)
                    {
                        // The casts below throw if a stored value has another type; the catch
                        // logs, returns false and leaves the list with only the norms read so far.
                        CyConfigOption opt = cat1.Options["currentNormIndex", false];
                        if (opt != null)
                            if (opt.Value != null)
                                this.currentNormIndex = (int)opt.Value;

                        opt = cat1.Options["currentZoneIndex", false];
                        if (opt != null)
                            if (opt.Value != null)
                                this.currentZoneIndex = (int)opt.Value;

                        // A norm subcategory with no Norm value still adds a norm, with its
                        // constructed values and no zones read from the file.
                        ZoneDataNorm norm = new ZoneDataNorm();
                        opt = cat1.Options["Norm", false];
                        if (opt != null && opt.Value != null)
                        {
                            norm.EnergieNorm = (ZoneDataNorm.eEnergyNorm)opt.Value;
                            foreach (CyConfigCategory cat2 in cat1.Categories)
                            {
                                ZoneDataSet set = new ZoneDataSet();
                                opt = cat2.Options["Name", false];
                                if (opt != null)
                                    if (opt.Value != null)
                                        set.Name = opt.Value as string;

                                opt = cat2.Options["IsCellar", false];
                                if (opt != null)
                                    if (opt.Value != null)
                                        set.IsCellar = (bool)opt.Value;

                                opt = cat2.Options["IsUnheated", false];
                                if (opt != null)
                                    if (opt.Value != null)
                                        set.IsUnheated = (bool)opt.Value;

                                opt = cat2.Options["ZoneColor", false];
                                if (opt != null)
                                    if (opt.Value != null)
                                        set.ZoneColor = (Color)opt.Value;

                                opt = cat2.Options["ZoneID", false];
                                if (opt != null)
                                    if (opt.Value != null)
                                        set.ZoneID = (Guid)opt.Value;
                                // Options that are missing or null leave the new ZoneDataSet's
                                // constructed values in place.
                                norm.ZoneList.Add(set);
                            }
                        }
                        ZoneNormList.Add(norm);
                    }

                    return true;
                }
                else
                {
                    // A null category returns false without touching the list.
                    return false;
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }
        /// <summary>
        /// Write the element default values
        /// </summary>
        /// <param name="eventArgs">The custom event args</param>
        /// <returns>True if successful, otherwise false</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory category = eventArgs.ConfigCategory;
                if (category != null)
                {
                    // Norm subcategories are named by position, for example "Norm 1" for entry 1,
                    // and zones likewise ("Zone 2" for the third zone); ReadDefaults does not use
                    // these names and walks subcategories in order.
                    for (int i = 0; i < this.zoneNormList.Count; i++)
                    {

                        string norm = "Norm " + i.ToString();
                        CyConfigCategory cat = category.Categories[norm, true];
                        if (cat != null)
                        {
                            CyConfigOption opt = cat.Options["currentNormIndex", true];
                            // As in each block below, a value is written only into an option whose
                            // current Value is not null.
                            if (opt != null)
                                if (opt.Value != null)
                                    opt.Value = this.currentNormIndex;

                            opt = cat.Options["currentZoneIndex", true];
                            if (opt != null)
                                if (opt.Value != null)
                                    opt.Value = this.currentZoneIndex;

                            opt = cat.Options["Norm", true];
                            if (opt != null)
                                if (opt.Value != null)
                                {

                                    opt.Value = this.zoneNormList[i].EnergieNorm;
                                    // The zone counter restarts at 0 for each norm, so every norm
                                    // subcategory has its own "Zone 0".
                                    int j = 0;
                                    foreach (ZoneDataSet set in this.zoneNormList[i].ZoneList)
                                    {

                                        string key = "Zone " + j.ToString();
                                        j++;
                                        CyConfigCategory cat2 = cat.Categories[key, true];

                                        if (cat2 != null)
                                        {
                                            opt = cat2.Options["Name", true];
                                            if (opt != null)
                                                if (opt.Value != null)
                                                    opt.Value = set.Name;

                                            opt = cat2.Options["IsCellar", true];
                                            if (opt != null)
                                                if (opt.Value != null)
                                                    opt.Value = set.IsCellar;

                                            opt = cat2.Options["IsUnheated", true];
                                            if (opt != null)
                                                if (opt.Value != null)
                                                    opt.Value = set.IsUnheated;

                                            opt = cat2.Options["ZoneColor", true];
                                            if (opt != null)
                                                if (opt.Value != null)
                                                    opt.Value = set.ZoneColor;

                                            opt = cat2.Options["ZoneID", true];
                                            if (opt != null)
                                                if (opt.Value != null)
                                                    opt.Value = set.ZoneID;
                                        }
                                    }
                                }
                        }
                    }
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Scans norms in list order and their zones in order; the first zone whose ID matches sets
        /// both outputs. If none matches, or the scan throws (logged), both outputs stay null.
        /// </summary>
        public void GetZoneDataByGuid(Guid key, out ZoneDataSet set, out ZoneDataNorm norm)
        {
            set = null;
            norm = null;
            try
            {
                foreach (ZoneDataNorm n in this.zoneNormList)
                {
                    foreach (ZoneDataSet s in n.ZoneList)
                    {
                        if (s.ZoneID == key)
                        {
                            set = s;
                            norm = n;
                            return;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Returns the first norm whose NormName equals the argument, or null when none does. An
        /// exception during the scan, such as a norm with a null NormName, is logged and also gives
        /// null.
        /// </summary>
        public ZoneDataNorm GetZoneDataByName(string NormName)
        {
            try
            {
                foreach (ZoneDataNorm n in this.zoneNormList)
                {
                    if (n.NormName.Equals(NormName))
                    {
                        return n;
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Thin wrapper over GetZoneDataByGuid that keeps only the zone; null when the ID is not
        /// found.
        /// </summary>
        public ZoneDataSet GetZoneDataSetByGuid(Guid key)
        {
            ZoneDataSet set;
            ZoneDataNorm norm;
            GetZoneDataByGuid(key, out set, out norm);
            return set;
        }

        /// <summary>
        /// Thin wrapper over GetZoneDataByGuid that keeps only the norm containing the zone; null
        /// when the ID is not found.
        /// </summary>
        public ZoneDataNorm GetZoneDataNormByGuid(Guid key)
        {
            ZoneDataSet set;
            ZoneDataNorm norm;
            GetZoneDataByGuid(key, out set, out norm);
            return norm;
        }

        /// <summary>
        /// Returns true when the list was rebuilt from the seed. Example: two norms where the
        /// second has an empty ZoneList skip the first branch, set error in the loop, and are
        /// cleared and reseeded, so the method returns true with both indices at 0.
        /// </summary>
        public bool ValidateAndIsRedevelop()
        {
            bool ret = false;
            if (this.zoneNormList.Count < 2)
            {
                // Clearing first is needed because Init returns early when more than one norm is
                // already present.
                this.zoneNormList.Clear();
                Init();
                ret = true;
            }

            bool error = false;
            foreach (ZoneDataNorm n in this.zoneNormList)
            {
                if (n.ZoneList == null || n.ZoneList.Count < 1)
                {
                    error = true;
                    break;
                }
            }
            if (error)
            {
                this.zoneNormList.Clear();
                bool c = Init();
                ret = true;
            }

            // Indices from the old list could point past the rebuilt lists, so both go back to the
            // first norm and zone.
            if (ret)
            {
                this.currentNormIndex = 0;
                this.currentZoneIndex = 0;
            }
            return ret;
        }

        #endregion

        #region properties
        /// <summary>
        /// Direct access to the stored list; the setter does no checking, so callers that assign
        /// null or an empty list rely on ValidateAndIsRedevelop or Init to restore a usable one.
        /// </summary>
        public BaseList<ZoneDataNorm> ZoneNormList
        {
            get { return zoneNormList; }
            set { zoneNormList = value; }
        }
        #endregion
    }
}
