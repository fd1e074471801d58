/*
 * AECManager is a static-only holder of process-wide AEC state: settings, the material database,
 * user materials, the AEC tables config and the registry ids of the layout, opening construction
 * and bar arrangement file types. Initialize has to run first: it loads that data, registers
 * object types, properties and IO registers, and adds file categories that point at the registry
 * ids it just stored. Two clipping flags are switched by paired Disable/Enable calls. Switching
 * wall and room clipping back on recalculates the ground plans of the storeys that own the objects
 * gathered in deletedObjects. The storey, height and environment lookups each rescan the
 * document's internal AEC foil, then its buildings, storeys and foils, in that order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Elements.InternalCladding;
using Brivelin.CyAEC.Elements.Terrain;
using Brivelin.CyAEC.Settings;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.OpeningConstruction;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Text;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyNcStruct;

using Brivelin.CySolid;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;

using Brivelin.CyCatalog;


namespace Brivelin.CyAEC
{
    public sealed partial class AECManager
    {
        /// <summary>
        /// Backing delegate for OneRoomCreated. It is null while nobody subscribes, and
        /// InvokeOneRoomCreated reads it directly instead of going through the event.
        /// </summary>
        private static AECManagerEventHandler OneRoomCreatedEvent;

        /// <summary>
        /// Backing delegate for FloorAssignPropsFromExistingFloor, read directly by
        /// InvokeFloorAssignPropsFromExistingFloor.
        /// </summary>
        private static AECManagerEventHandler FloorAssignPropsFromExistingFloorEvent;

        /// <summary>
        /// The explicit accessors make subscribing lock-free and thread-safe. Delegates are
        /// immutable, so each change builds a new combined delegate and publishes it with a
        /// compare-and-swap.
        /// </summary>
        public static event AECManagerEventHandler OneRoomCreated
        {
            add
            {
                AECManagerEventHandler aECManagerEventHandler;
                AECManagerEventHandler value2;
                do
                {
                    // Snapshot of the current handler list. The new delegate below is built from
                    // this snapshot and written only if the field still holds it.
                    aECManagerEventHandler = OneRoomCreatedEvent;
                    // If the field changed since the snapshot, CompareExchange returns the other
                    // value and the loop retries. Without the loop, a subscriber added at the same
                    // moment on another thread would be overwritten and lost.
                    value2 = (AECManagerEventHandler)Delegate.Combine(aECManagerEventHandler, value);
                }
                while (Interlocked.CompareExchange(ref OneRoomCreatedEvent, value2, aECManagerEventHandler) != aECManagerEventHandler);
            }
            remove
            {
                AECManagerEventHandler aECManagerEventHandler;
                AECManagerEventHandler value2;
                do
                {
                    aECManagerEventHandler = OneRoomCreatedEvent;
                    // Delegate.Remove takes off the last occurrence of the handler. If the handler
                    // is not subscribed it returns the list unchanged, and removing the only
                    // handler leaves null.
                    value2 = (AECManagerEventHandler)Delegate.Remove(aECManagerEventHandler, value);
                }
                while (Interlocked.CompareExchange(ref OneRoomCreatedEvent, value2, aECManagerEventHandler) != aECManagerEventHandler);
            }
        }
        /// <summary>
        /// Same compare-and-swap pattern as OneRoomCreated, applied to the floor event's backing
        /// field.
        /// </summary>
        public static event AECManagerEventHandler FloorAssignPropsFromExistingFloor
        {
            add
            {
                AECManagerEventHandler aECManagerEventHandler;
                AECManagerEventHandler value2;
                do
                {
                    // Snapshot for the compare-and-swap, as in OneRoomCreated's add accessor.
                    aECManagerEventHandler = FloorAssignPropsFromExistingFloorEvent;
                    value2 = (AECManagerEventHandler)Delegate.Combine(aECManagerEventHandler, value);
                }
                while (Interlocked.CompareExchange(ref FloorAssignPropsFromExistingFloorEvent, value2, aECManagerEventHandler) != aECManagerEventHandler);
            }
            remove
            {
                AECManagerEventHandler aECManagerEventHandler;
                AECManagerEventHandler value2;
                do
                {
                    aECManagerEventHandler = FloorAssignPropsFromExistingFloorEvent;
                    // Same removal rules as above: an unknown handler changes nothing, and the
                    // last removal leaves null.
                    value2 = (AECManagerEventHandler)Delegate.Remove(aECManagerEventHandler, value);
                }
                while (Interlocked.CompareExchange(ref FloorAssignPropsFromExistingFloorEvent, value2, aECManagerEventHandler) != aECManagerEventHandler);
            }
        }

        /// <summary>
        /// Raises OneRoomCreated for all subscribers. An exception from a handler is caught and
        /// only its stack trace is logged, so the caller continues. As with any multicast call,
        /// handlers after the throwing one in the list do not run.
        /// </summary>
        internal static void InvokeOneRoomCreated(AECManagerEventArgs args)
        {
            try
            {
                if (OneRoomCreatedEvent != null)
                {
                    OneRoomCreatedEvent(args);
                }
            }
            catch (Exception ex)
            {
                // Only the stack trace is logged, not the message. No context object is passed to
                // Logging.Log.
                Logging.Log(null, ex.StackTrace);
            }
        }
        /// <summary>
        /// Raises FloorAssignPropsFromExistingFloor. It catches and logs exceptions the same way as
        /// InvokeOneRoomCreated.
        /// </summary>
        internal static void InvokeFloorAssignPropsFromExistingFloor(AECManagerEventArgs args)
        {
            try
            {
                if (FloorAssignPropsFromExistingFloorEvent != null)
                {
                    FloorAssignPropsFromExistingFloorEvent(args);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace);
            }
        }

        /// <summary>
        /// Private and empty, so the class cannot be instantiated; every member is static.
        /// </summary>
        private AECManager()
        {
        } 

        #region Attributes

        /// <summary>
        /// Shared settings exposed through Settings. EnableWallsAndRoomClipping reads
        /// Diverse.AutoWallClipping from it.
        /// </summary>
        private static readonly AECSettings settings = new AECSettings();
        /// <summary>
        /// The registry ids stay at their initial values until Initialize assigns them. The
        /// Custom...FileTypeID properties return them unchanged.
        /// </summary>
        private static readonly FileTypeIds fileTypeIds = new FileTypeIds();
        /// <summary>
        /// Filled by ReadDatabase and then ReadDefaults at the start of Initialize.
        /// </summary>
        private static readonly AECMaterialDatabase database = new AECMaterialDatabase();
        /// <summary>
        /// User materials, loaded by Read in Initialize after the AEC tables config.
        /// </summary>
        private static readonly AECMaterialContainer userMaterials = new AECMaterialContainer();

        /// <summary>
        /// General clipping switch. Only DisableClipping and EnableClipping change it, and
        /// ClippingEnabled reports it.
        /// </summary>
        private static bool clipping = true;
        /// <summary>
        /// Wall and room clipping switch. While it is false, the objects held in deletedObjects
        /// decide which storeys are recalculated when it turns true again.
        /// </summary>
        private static bool clippingWallAndCreateRooms = true;

        /// <summary>
        /// Cleared when wall and room clipping is switched off. When it is switched on again, it is
        /// copied and cleared, and the copy is handed to the ground plan recalculation.
        /// </summary>
        private static BaseObjectCollList deletedObjects = new BaseObjectCollList();
        private static bool clippingWallAndRelativeElementsDebug = false;
        // the insertion or removal (its event arguments) that switched wall and room clipping off, so that its own
        // after-handler switches it on again (a text object re-inserting itself inserts inside an insertion)
        internal static object wallAndRoomClippingDisabledBy;

        internal static BaseObjectCollList collectedObjects = new BaseObjectCollList();

        // category and option names of the AEC tables (stand-in: the names are in no file, so each holds its own name)
        public const string RoomClassCategory = "RoomClassCategory";
        public const string SpaceInZoneGroupCategory = "SpaceInZoneGroupCategory";
        public const string GroupSystemInternalCategory = "GroupSystemInternalCategory";
        public const string GroupSystemCommonCategory = "GroupSystemCommonCategory";
        public const string GroupSystemUserCategory = "GroupSystemUserCategory";
        public const string ExtensionCategory = "ExtensionCategory";
        public const string InstallationCategory = "InstallationCategory";
        public const string DomesticCategory = "DomesticCategory";
        public const string SupplyCategory = "SupplyCategory";
        public const string DisposalCategory = "DisposalCategory";
        public const string LoadBearingCategory = "LoadBearingCategory";
        public const string ClassOption = "ClassOption";
        public const string NameOption = "NameOption";
        public const string DescriptionOption = "DescriptionOption";
        // the layouts' default options (a layer's options carry its index in front, as prefix-indexed
        // config names do) and the default material keys of the layouts' element types
        public const string ConfigOption_DefaultPresetFile = "ConfigOption_DefaultPresetFile";
        /// <summary>
        /// Format string with two placeholders ahead of the fixed text. For example, string.Format
        /// with "A" and 3 gives "A3ConfigOption_DefaultLayerLoadBearingName".
        /// </summary>
        public const string ConfigOption_DefaultLayerLoadBearingName = "{0}{1}ConfigOption_DefaultLayerLoadBearingName";
        public const string ConfigOption_DefaultLayerNameName = "{0}{1}ConfigOption_DefaultLayerNameName";
        public const string ConfigOption_DefaultLayerWidthName = "{0}{1}ConfigOption_DefaultLayerWidthName";
        public const string DefaultMaterialDirectory = "DefaultMaterialDirectory";
        public const string DefaultLayerMaterialDirectory = "DefaultLayerMaterialDirectory";
        public const string DefaultWallMaterialDirectory = "DefaultWallMaterialDirectory";
        public const string DefaultCeilingMaterialDirectory = "DefaultCeilingMaterialDirectory";
        public const string DefaultFloorMaterialTop1Directory = "DefaultFloorMaterialTop1Directory";
        public const string DefaultFloorMaterialTop2Directory = "DefaultFloorMaterialTop2Directory";
        public const string DefaultInternalCladdingMaterialDirectory = "DefaultInternalCladdingMaterialDirectory";

        /// <summary>
        /// These are static readonly rather than const, so other assemblies read the value at run
        /// time instead of compiling it in. Walls and floors share the same value, and ceilings use
        /// a different one.
        /// </summary>
        public static readonly int wallDrawingPriority = 9;
        public static readonly int ceilingDrawingPriority = 11;
        public static readonly int floorDrawingPriority = 9;

        /// <summary>
        /// Read-only view of the wall and room clipping switch. Only DisableWallsAndRoomClipping
        /// and EnableWallsAndRoomClipping change it.
        /// </summary>
        public static bool ClippingWallAndCreateRooms
        {
            get { return clippingWallAndCreateRooms; }
        }

        #endregion

        #region Properties

        public static AECSettings Settings
        {
            get { return settings; }
        }
        public static AECMaterialDatabase MaterialDatabase
        {
            get { return database; }
        }
        public static AECMaterialContainer UserMaterials
        {
            get { return userMaterials; }
        }

        /// <summary>
        /// Null until Initialize assigns it, so AecTables returns null before then.
        /// </summary>
        private static CyConfig aecTables;
        public static CyConfig AecTables
        {
            get { return aecTables; }
        }

        /// <summary>
        /// Registry id of the layout IORegister, set in InitializeAecCustomInsetFileType.
        /// </summary>
        public static int CustomLayoutFileTypeID
        {
            get { return fileTypeIds.Layout; }
        }
        /// <summary>
        /// Registry id of the opening construction IORegister. Both the door construction and
        /// window construction categories link to it.
        /// </summary>
        public static int CustomOpeningConstructionFileTypeID
        {
            get { return fileTypeIds.OpeningConstruction; }
        }
        public static int CustomBarArrangementFileTypeID
        {
            get { return fileTypeIds.BarArrangement; }
        }

        #endregion
        #region Clipping

        /// <summary>
        /// Returns true only when this call switched clipping off. Only the caller that got true
        /// should call EnableClipping. Example: A disables and gets true; a nested B gets false, so
        /// B must not re-enable while A still needs clipping off.
        /// </summary>
        public static bool DisableClipping()
        {
            if (clipping == true)
            {
                clipping = false;
                return true;
            }
            return false;
        }
        /// <summary>
        /// Idempotent: calling it while clipping is already on changes nothing.
        /// </summary>
        public static void EnableClipping()
        {
            if (clipping == false)
            {
                clipping = true;
            }
        }

        /// <summary>
        /// Same true-only-for-the-switching-caller contract as DisableClipping. Clearing
        /// deletedObjects makes the next re-enable process only objects gathered during this off
        /// period.
        /// </summary>
        public static bool DisableWallsAndRoomClipping()
        {
            if (clippingWallAndCreateRooms == true)
            {
                clippingWallAndCreateRooms = false;
                deletedObjects.Clear();
                return true;
            }
            return false;
        }
        public static void EnableWallsAndRoomClipping()
        {
            EnableWallsAndRoomClipping(null);
        }
        /// <summary>
        /// Re-enables wall and room clipping. If objects were gathered while it was off, it
        /// recalculates the ground plans of the storeys they belong to before the flag flips. When
        /// it is already on, nothing happens at all.
        /// </summary>
        public static void EnableWallsAndRoomClipping(BaseObjectCollList deletedObjectsFromUndo)
        {
            if (clippingWallAndCreateRooms == false)
            {
                // With nothing gathered, only the flag is set, and any undo list passed in is not
                // used.
                if (deletedObjects.Count > 0)
                {
                    // A snapshot is taken and the shared list emptied before any recalculation.
                    // The work below then runs on the copy while the shared list starts empty
                    // again.
                    BaseObjectCollList deletedObjectsCopy = new BaseObjectCollList();
                    foreach (BaseObject obj in deletedObjects)
                    {
                        deletedObjectsCopy.Add(obj);
                    }

                    deletedObjects.Clear();

                    if (deletedObjectsFromUndo != null)
                    {
                        // Undo path: storeys are found from the undo objects themselves. Every
                        // undo object is offered to every foil of each such storey. The cast
                        // passes null for objects that are not BRoom.
                        List<BStory> stories = GetStoriesList(deletedObjectsFromUndo);
                        foreach (BStory story in stories)
                        {
                            foreach (BFoil foil in story.Foils.BaseObjectList)
                            {
                                foreach (BaseObject obj in deletedObjectsFromUndo)
                                {
                                    story.AddRoomFromUndoBuffer(obj as BRoom, foil, UndoMode.CreateItem);
                                }
                            }
                        }
                    }

                    // Storeys of the gathered objects, each listed once, in the order they are
                    // first met.
                    List<BStory> presentStories = GetStoriesList(deletedObjectsCopy);
                    foreach (BStory story in presentStories)
                    {
                        // The AutoWallClipping setting picks the overload. With it on, no object
                        // list is passed; otherwise the snapshot is passed so the recalculation
                        // can use those objects.
                        if (settings.Diverse.AutoWallClipping)
                        {
                            MeCalculateGroundPlan(story, true, null);
                        }
                        else
                        {
                            MeCalculateGroundPlan(story, true, false, deletedObjectsCopy);
                        }
                    }
                }
                // The flag flips only after the recalculation, so that work runs while wall and
                // room clipping is still off.
                clippingWallAndCreateRooms = true;
            }
        }
        /// <summary>
        /// Maps objects to their distinct storeys. If an object's Foil is null, its FoilGuid is
        /// looked up in its own document. Objects with no resolvable foil, no storey, or that throw
        /// during lookup are skipped. Deduplication uses List.Contains, a linear scan per object.
        /// </summary>
        private static List<BStory> GetStoriesList(BaseObjectCollList objects)
        {
            List<BStory> stories = new List<BStory>();
            foreach (BaseObject baseObject in objects)
            {
                try
                {
#region Find building and elements
                    BFoil foil = baseObject.Foil;
                    if (foil == null)
                    {
                        foil = baseObject.Document.FindBaseObjectByGuid(baseObject.FoilGuid) as BFoil;
                    }
                    if (foil == null)
                    {
                        continue;
                    }

                    // Resolves the storey by reference match of the foil. The result is null when
                    // the document has no environment or no storey holds the foil.
                    BStory story = AECManager.GetStoryFromFoil(baseObject.Document, foil);
                    if (story != null)
                    {
                        if (!stories.Contains(story))
                        {
                            stories.Add(story);
                        }
                    }
    #endregion
                }
                catch
                {
                    continue;
                }
            }
            return stories;
        }
        #endregion

        /// <summary>
        /// Reports the general clipping switch only, not the wall and room one.
        /// </summary>
        public static bool ClippingEnabled()
	    {
            return clipping;
        }
       
        /// <summary>
        /// Sets up all shared AEC state once. The order matters: InitializeAecCustomInsetFileType
        /// and the opening construction and bar arrangement registrations must store their registry
        /// ids before the categories below are built from them. Without that, the categories would
        /// link to unset ids.
        /// </summary>
        public static void Initialize()
        {
            database.ReadDatabase();
            database.ReadDefaults();

            // The tables file is looked up in the culture folder as the resource name plus the
            // default config extension.
            string aecTablesFileName = Path.Combine(GlobalConfig.AppCulturePath, ResourceHelper.GetString(AecConstants.Resource.AEC_TABLES_CONFIG_FILE_NAME) + CyConfig.DefaultConfigExtension);
            if (System.IO.File.Exists(aecTablesFileName))
            {
                aecTables = new CyConfig(aecTablesFileName);
            }
            else
            {
                // Fallback when that file is missing: the config is built from the bare resource
                // name with automatic storage selection.
                aecTables = new CyConfig(ResourceHelper.GetString(AecConstants.Resource.AEC_TABLES_CONFIG_FILE_NAME), false, CyConfigStorageType.Auto);
            }

            userMaterials.Read();
            
            // Object types are registered before their property objects.
            RegisterAECBaseObjectTypes();
            RegisterAECBaseProperties();

            // Must come before the category block, because the Layouts category reads
            // fileTypeIds.Layout.
            InitializeAecCustomInsetFileType();
                        

            // Create AEC category CustomOpeningConstruction
            IORegister customOpeningConstructionIORegister = new IORegister(ResourceHelper.GetString(AecConstants.Resource.CUSTOM_OPENING_CONSTRUCTION_IOREGISTRY_NAME));

            int ecotypeLoaderIndex = customOpeningConstructionIORegister.Loaders.Add(new ConstructionLoader());
            int ecotypeWriterIndex = customOpeningConstructionIORegister.Writers.Add(new ConstructionWriter());

            // The register gets two search paths: the default path and then the remote path. Both
            // are flagged Primary and Secondary.
            customOpeningConstructionIORegister.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.CUSTOM_OPENING_CONSTRUCTION_DEFAULT_PATH_CONFIG_NAME, AecConstants.Configuration.CUSTOM_OPENING_CONSTRUCTION_DEFAULT_PATH_CONFIG_VALUE_DEFAULT), PathFlags.Primary | PathFlags.Secondary);
            int defaultRemoteECPath = customOpeningConstructionIORegister.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.CUSTOM_OPENING_CONSTRUCTION_DEFAULT_REMOTE_PATH_CONFIG_NAME, AecConstants.Configuration.CUSTOM_OPENING_CONSTRUCTION_DEFAULT_REMOTE_PATH_CONFIG_VALUE_DEFAULT), PathFlags.Primary | PathFlags.Secondary);

            // Called after the loader and writer are added, so the supported file types reflect
            // them.
            customOpeningConstructionIORegister.UpdateSupportedFileTypes();
            customOpeningConstructionIORegister.FileDetailsFormat = ResourceHelper.GetString(AecConstants.Resource.CUSTOM_OPENING_CONSTRUCTION_FILE_DETAILS_FORMAT);
            customOpeningConstructionIORegister.UnknownFormat = ResourceHelper.GetString(AecConstants.Resource.CUSTOM_OPENING_CONSTRUCTION_UNKNOWN_FORMAT);

            // The registry index returned here becomes the id that the door construction and
            // window construction categories refer to.
            fileTypeIds.OpeningConstruction = IOManager.IORegistry.Add(customOpeningConstructionIORegister);

            // Create AEC category CustomBarArrangement
            IORegister customBarArrangementIORegister = new IORegister(ResourceHelper.GetString(AecConstants.Resource.CUSTOM_BAR_ARRANGEMENT_IOREGISTRY_NAME));
            int barArrangementLoaderIndex = customBarArrangementIORegister.Loaders.Add(new BarArrangementLoader());
            customBarArrangementIORegister.Writers.Add(new BarArrangementWriter());

            // A single default path, taken from the config value or its fallback.
            int defaultBarArrangementPath = customBarArrangementIORegister.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.CUSTOM_BAR_ARRANGEMENT_DEFAULT_PATH_CONFIG_NAME, AecConstants.Configuration.CUSTOM_BAR_ARRANGEMENT_DEFAULT_PATH_CONFIG_VALUE_VARIABLE), PathFlags.Primary | PathFlags.Secondary);

            customBarArrangementIORegister.UpdateSupportedFileTypes();
            customBarArrangementIORegister.FileDetailsFormat = ResourceHelper.GetString(AecConstants.Resource.CUSTOM_BAR_ARRANGEMENT_FILE_DETAILS_FORMAT);
            customBarArrangementIORegister.UnknownFormat = ResourceHelper.GetString(AecConstants.Resource.CUSTOM_BAR_ARRANGEMENT_UNKNOWN_FORMAT);

            // Stored for CustomBarArrangementFileTypeID and for the bar arrangement category.
            fileTypeIds.BarArrangement = IOManager.IORegistry.Add(customBarArrangementIORegister);

            // Categories are added only when IOManager is already initialized. Otherwise the IO
            // registers exist but no categories point at them.
            if (IOManager.IsInitialized)
            {
                // Add AECCategory Layout and CustomOpeningConstruction, CustomBarArrangement.
                AECCategory openingConstructionCategory = new AECCategory(AECCategoryType.DoorConstructions, CyFileType.CyExtern, fileTypeIds.OpeningConstruction);
                // Door constructions use the remote-path setting, while window constructions use
                // the default-path setting. Both share the same opening construction register id.
                openingConstructionCategory.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.CUSTOM_OPENING_CONSTRUCTION_DEFAULT_REMOTE_PATH_CONFIG_NAME, AecConstants.Configuration.CUSTOM_OPENING_CONSTRUCTION_DEFAULT_REMOTE_PATH_CONFIG_VALUE_DEFAULT));
                openingConstructionCategory.Flags = FileTypeCategoryFlags.SupportsModel;
                IOManager.IOCategories.Add(openingConstructionCategory);

                // XML categories get -1 instead of a register id, so they are not linked to any of
                // the registers made above.
                AECCategory doorCategory = new AECCategory(AECCategoryType.Doors, CyFileType.XML, -1);
                int doorCategoryPath = doorCategory.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.DOOR_DEFAULT_PATH_CONFIG_NAME, AecConstants.Configuration.DOOR_DEFAULT_PATH_CONFIG_VALUE_VARIABLE));
                doorCategory.Flags = FileTypeCategoryFlags.SupportsModel;
                IOManager.IOCategories.Add(doorCategory);

                AECCategory windowConstructionCategory = new AECCategory(AECCategoryType.WindowConstructions, CyFileType.CyExtern, fileTypeIds.OpeningConstruction);
                int windowConstructionDefaultPath = windowConstructionCategory.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.CUSTOM_OPENING_CONSTRUCTION_DEFAULT_PATH_CONFIG_NAME, AecConstants.Configuration.CUSTOM_OPENING_CONSTRUCTION_DEFAULT_PATH_CONFIG_VALUE_DEFAULT));
                windowConstructionCategory.Flags = FileTypeCategoryFlags.SupportsModel;
                int windowConstructionCategoryIndex = IOManager.IOCategories.Add(windowConstructionCategory);
                // Only the window construction category is mapped into the catalog folders, keyed
                // by its default path.
                Catalog.FileTypeCategoryFolders.Add(windowConstructionCategory.DefaultPaths.GetDefaultPath(), windowConstructionCategory);

                AECCategory windowCategory = new AECCategory(AECCategoryType.Windows, CyFileType.XML, -1);
                int windowCategoryPath = windowCategory.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.WINDOW_DEFAULT_PATH_CONFIG_NAME, AecConstants.Configuration.WINDOW_DEFAULT_PATH_CONFIG_VALUE_DEFAULT));
                windowCategory.Flags = FileTypeCategoryFlags.SupportsModel;
                int windowsCategoryAECfFtypeIndex = IOManager.IOCategories.Add(windowCategory);

                AECCategory roofWindowCategory = new AECCategory(AECCategoryType.RoofWindows, CyFileType.XML, -1);
                int roofWindowCategoryPath = roofWindowCategory.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.ROOF_WINDOW_DEFAULT_PATH_CONFIG_NAME, AecConstants.Configuration.ROOF_WINDOW_DEFAULT_PATH_CONFIG_VALUE_DEFAULT));
                roofWindowCategory.Flags = FileTypeCategoryFlags.SupportsModel;
                IOManager.IOCategories.Add(roofWindowCategory);

                AECCategory layoutCategory = new AECCategory(AECCategoryType.Layouts, CyFileType.CyExtern, fileTypeIds.Layout);
                int layoutCategoryPath = layoutCategory.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.CUSTOM_LAYOUT_DEFAULT_PATH_CONFIG_NAME, AecConstants.Configuration.CUSTOM_LAYOUT_DEFAULT_PATH_CONFIG_VALUE_VARIABLE));
                int layoutCategoryIndex = IOManager.IOCategories.Add(layoutCategory);

                AECCategory barArrangementCategory = new AECCategory(AECCategoryType.BarArrangement, CyFileType.CyExtern, fileTypeIds.BarArrangement);
                int barArrangementDefaultPath = barArrangementCategory.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.CUSTOM_BAR_ARRANGEMENT_DEFAULT_PATH_CONFIG_NAME, AecConstants.Configuration.CUSTOM_BAR_ARRANGEMENT_DEFAULT_PATH_CONFIG_VALUE_VARIABLE));
                IOManager.IOCategories.Add(barArrangementCategory);
            }

            // Terrain objects are excluded from text label detection.
            TextLabelTool.DetectionArgs.IgnoreTypes.Add(typeof(BaseTerrain));

            RegisterTextVariables();
            // A new document gets its environment, building, first storey and terrain, and inserted
            // or removed objects reach the clipping, through these document events.
            documentEventListener = new DocumentEventListener();
        }

        private static DocumentEventListener documentEventListener;
        private static readonly System.Collections.Hashtable m_document_cache = new System.Collections.Hashtable();

        /// <summary>
        /// Registers the inset (layout) definitions: their IORegister with loader, writer and
        /// default path, whose id the Layouts category links to.
        /// </summary>
        private static void InitializeAecCustomInsetFileType()
        {
            // Create AEC category Layout                                                

            IORegister customLayoutIORegister = new IORegister(ResourceHelper.GetString(AecConstants.Resource.INSET_DEFINITION_IOREGISTRY_NAME));

            customLayoutIORegister.Loaders.Add(new LayoutLoader());
            int customLayoutWriterIndex = customLayoutIORegister.Writers.Add(new LayoutWriter());

            customLayoutIORegister.DefaultPaths.AddSplittedPath(GlobalConfig.AECPaths.GetDefaultPath(), GlobalConfig.GetExeConfigValue(AecConstants.Configuration.CUSTOM_LAYOUT_DEFAULT_PATH_CONFIG_NAME, AecConstants.Configuration.CUSTOM_LAYOUT_DEFAULT_PATH_CONFIG_VALUE_VARIABLE));
            customLayoutIORegister.UpdateSupportedFileTypes();
            customLayoutIORegister.FileDetailsFormat = ResourceHelper.GetString(AecConstants.Resource.INSET_DEFINITION_FILE_DETAILS_FORMAT);
            customLayoutIORegister.UnknownFormat = ResourceHelper.GetString(AecConstants.Resource.INSET_DEFINITION_UNKNOWN_FORMAT);

            // This id is what CustomLayoutFileTypeID returns and what the Layouts category links
            // to.
            fileTypeIds.Layout = IOManager.IORegistry.Add(customLayoutIORegister);
        }

        /// <summary>
        /// Scans only the document group's top-level objects for foils named InternalAECFoilName.
        /// It returns the first BEnvironment inside the first such foil that holds one, or null.
        /// Every storey and height lookup repeats this scan.
        /// </summary>
        public static BEnvironment GetEnvironment(Document doc)
        {
            foreach (BaseObject obj in doc.DocumentGroup.BaseObjectList)
            {
                BFoil foil = obj as BFoil;
                if (foil != null)
                {
                    if (foil.Name == AECModelNode.InternalAECFoilName)
                    {
                        foreach (BaseObject model in foil.BaseObjectList)
                        {
                            if (model is BEnvironment)
                            {
                                return model as BEnvironment;
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the height of the storey that holds the foil by reference, searching buildings,
        /// storeys and foils in order. The fallback is 2.8 when there is no environment or no
        /// storey holds the foil.
        /// </summary>
        public static double GetHeightFromFoil(Document doc, BFoil foil)
        {
            BEnvironment environment = GetEnvironment(doc);
            if (environment == null)
            {
                return 2.8;
            }

            foreach (BBuilding building in environment.Buildings)
            {
                foreach (BStory story in building.Stories)
                {
                    foreach (BaseObject obj in story.Foils.BaseObjectList)
                    {
                        BFoil otherFoil = obj as BFoil;
                        if (otherFoil != null)
                        {
                            if (otherFoil == foil)
                            {
                                return story.Props.Height;
                            }
                        }
                    }
                }
            }

            return 2.8;
        }

        /// <summary>
        /// Checks whether the opening's top reaches above the storey that owns the given foil. The
        /// top is the host storey's level plus the opening's height plus its parapet. Example:
        /// level 3.0, height 1.2, parapet 0.9 gives 5.1. A storey at 3.0 with height 2.8 ends at
        /// 5.8, and 5.1 &gt; 5.8 is false.
        /// </summary>
        public static bool OpeningOverlapsStory(BaseOpening opening, BFoil foil)
        {
            if (opening == null || opening.Document == null)
            {
                return false;
            }
            BStory StoryOpening = AECManager.GetStoryFromFoil(opening.Document, foil);

            // Without a storey for the given foil there is nothing to compare against, so the
            // result is false.
            if (StoryOpening == null)
            {
                return false;
            }
            // The opening's own storey supplies the base level. If the opening's foil belongs to
            // no storey, the given foil's storey is used instead.
            BStory host = AECManager.GetStoryFromFoil(opening.Document, opening.Foil);
            if (host == null)
            {
                host = StoryOpening;
            }

            double yMax = host.Level + opening.Height;
            // Only the first matching type adds its parapet height; opening types matching none of
            // these add nothing. BaseWindowConstruction is tested before BaseWindow.
            if (opening is BaseWindowConstruction)
            {
                yMax += (opening as BaseWindowConstruction).WindowProps.ParapetHeight;
            }
            else if (opening is BaseWindow)
            {
                yMax += (opening as BaseWindow).WindowProps.ParapetHeight;
            }
            else if (opening is BaseHole)
            {
                yMax += (opening as BaseHole).HoleProps.ParapetHeight;
            }
            else if (opening is BaseDoor)
            {
                yMax += (opening as BaseDoor).DoorProps.ParapetHeight;
            }
            // Strictly greater: a top exactly at the storey's upper edge does not count as
            // overlapping.
            return yMax > StoryOpening.Level + StoryOpening.Height;
        }
        /// <summary>
        /// A coarse top-view test on bounding boxes only. It is true when the opening's transformed
        /// box lies inside or crosses the wall's edge box. Because boxes are compared, a slanted
        /// wall's box can report a hit even where the wall itself is not.
        /// </summary>
        public static bool OpeningHitsWall(BaseOpening opening, BaseWall wall)
        {
            if (opening == null || wall == null)
            {
                return false;
            }

            Poly2 openingPoly = new Poly2(opening.GetTopViewPoly());
            // Moves the opening's top-view outline into its placement with its transformation
            // matrix before the box is taken.
            openingPoly.Transform(opening.Transformation.Matrix);
            BBox2 openingBBox = openingPoly.GetBBox();
            BBox2 wallBBox = wall.TopViewEdges.GetBBox();
            if (openingBBox.IsInside(wallBBox) || openingBBox.Intersect(wallBBox))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Reference match on the foil. The first storey that holds it wins, and the result is null
        /// if there is no environment or no match.
        /// </summary>
        public static BStory GetStoryFromFoil(Document doc, BFoil foil)
        {
            BEnvironment environment = GetEnvironment(doc);
            if (environment == null)
            {
                return null;
            }

            foreach (BBuilding building in environment.Buildings)
            {
                foreach (BStory story in building.Stories)
                {
                    foreach (BaseObject obj in story.Foils.BaseObjectList)
                    {
                        BFoil otherFoil = obj as BFoil;
                        if (otherFoil != null)
                        {
                            if (otherFoil == foil)
                            {
                                return story;
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Same search as the overload above, but matched by ObjectGuid. It suits callers that hold
        /// only the guid.
        /// </summary>
        public static BStory GetStoryFromFoil(Document doc, Guid foilGuid)
        {
            BEnvironment environment = GetEnvironment(doc);
            if (environment == null)
            {
                return null;
            }

            foreach (BBuilding building in environment.Buildings)
            {
                foreach (BStory story in building.Stories)
                {
                    foreach (BaseObject obj in story.Foils.BaseObjectList)
                    {
                        BFoil otherFoil = obj as BFoil;
                        if (otherFoil != null)
                        {
                            if (otherFoil.ObjectGuid == foilGuid)
                            {
                                return story;
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Registers seven property objects: internal cladding and its layout, floor and its
        /// layout, room, room label and room area. Initialize calls it right after the object types
        /// are registered.
        /// </summary>
        public static void RegisterAECBaseProperties()
        {
            Application.RegisterBasePropertiesObject(new BaseInternalCladdingProperties(false));
            Application.RegisterBasePropertiesObject(new BaseLayoutProperties(typeof(BaseInternalCladding), 0, false));
            Application.RegisterBasePropertiesObject(new Elements.Floor.BaseFloorProperties(null, false));
            Application.RegisterBasePropertiesObject(new BaseLayoutProperties(typeof(BaseFloor), 0, false));

            Application.RegisterBasePropertiesObject(new RoomProperties());
            Application.RegisterBasePropertiesObject(new RoomLabelProperties());
            Application.RegisterBasePropertiesObject(new RoomAreaProperties());
        }
    }
}
