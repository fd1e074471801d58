/*
 * Re-clips the building model after changes, registers global text variables, and sets up new
 * documents. UpdateExtentsModell and UpdateSolidsModell each gather element lists, then hand them
 * to a fixed sequence of clip calls; later calls receive lists that earlier steps filled or
 * returned. Both methods do nothing while the static clipping flag is false. DocumentEventListener
 * subscribes to document-manager, document and dialog events when it is constructed. On document
 * creation it seeds the new document with project data objects, an internal foil, and an
 * environment, building, story and terrain.
 */
using System;
using System.Text;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

using Brivelin.CyMath;

using Brivelin.CySolid;
using Brivelin.CySolid.Collections;


using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;

using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Terrain;

using Brivelin.CyCatalog;

namespace Brivelin.CyAEC
{
  public sealed partial class AECManager
  {
    #region Update methods

    /// <summary>
    /// With a null story, the per-story lists come from the whole document; otherwise the scope is
    /// GivenObject with that story as the given object. Roofs, roof windows and chimneys are always
    /// fetched document-wide. The ceiling list is not a plain lookup: it is what ClipCeilings
    /// returns, and the same list then feeds the wall, ceiling, support, room and cladding steps.
    /// </summary>
    private static void UpdateExtentsModell(BEnvironment Environment, BStory StoryMussAlleSchraegenSchneiden)
    {
      // The static clipping flag turns off all model updating; when it is false nothing is fetched
      // or changed.
      if (!clipping)
      {
        return;
      }    
      BaseObjectCollList PllBRoofList    = Environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof),            true);
      BaseObjectCollList PllRoofWindList = Environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoofWindow));
      BaseObjectCollList PllChimneyList  = Environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseChimney));
      // GivenObject limits the lookups below to the passed story; it is replaced by document scope
      // when no story is given.
      ObjectSearchScope SearchScope      = ObjectSearchScope.GivenObject;

      if (StoryMussAlleSchraegenSchneiden == null)
      {
        SearchScope = ObjectSearchScope.Document;
      }

      BaseObjectCollList PllBWallList     = Environment.GetObjects(SearchScope, StoryMussAlleSchraegenSchneiden, typeof(BaseWall),  true);// pll has to get updated with all from neighbour story
      BaseObjectCollList PllCwmzList      = ClipCeilings(Environment, SearchScope, StoryMussAlleSchraegenSchneiden, true);
      BaseObjectCollList PllBFloorList    = Environment.GetObjects(SearchScope, StoryMussAlleSchraegenSchneiden, typeof(BaseFloor));
      BaseObjectCollList PllBearerList    = Environment.GetObjects(SearchScope, StoryMussAlleSchraegenSchneiden, typeof(BaseBearer));
      BaseObjectCollList PllSupportList   = Environment.GetObjects(SearchScope, StoryMussAlleSchraegenSchneiden, typeof(BaseSupport));
      BaseObjectCollList PllERoomsList    = Environment.GetObjects(SearchScope, StoryMussAlleSchraegenSchneiden, typeof(BRoom));

      // The calls run in this fixed order and share the lists built above. Walls are clipped
      // against the ceiling list before ClipCeilings is called again on those ceilings.
      ClipCeilingDelegate(Environment, PllBWallList, PllCwmzList, PllBRoofList, true);
      ClipCeilings(Environment, PllCwmzList, null, PllBRoofList, PllChimneyList, true);
      strikeThroughObjects(Environment, PllBFloorList, PllBearerList, PllChimneyList, PllSupportList, PllBRoofList, true, true);
      ClipBearers(Environment, PllBearerList, PllBRoofList, true);
      strikeThroughSupport(Environment, PllSupportList, PllBRoofList, PllCwmzList, true);
      ClipRooms(Environment, PllERoomsList, PllCwmzList, PllBRoofList, PllSupportList, PllChimneyList, true);

      // Internal-cladding clipping works on the list derived here from the rooms, not on the rooms
      // themselves.
      BaseObjectCollList PllAuxERoomsList = GetRoofClippedCladdings(Environment, PllERoomsList);

      ClipInternalCladdings(Environment, PllAuxERoomsList, PllCwmzList, PllRoofWindList, PllChimneyList, PllSupportList, PllBRoofList, true);
    }

    /// <summary>
    /// SearchScope applies only to the chimney, support, ceiling and floor lookups. Roofs, roof
    /// solids, bearers, rooms and roof windows are always taken from the whole document.
    /// PllObjToCutList goes to ceiling clipping and to RebuildWalls.
    /// </summary>
    private static void UpdateSolidsModell(BEnvironment Environment, BaseObjectCollList PllObjToCutList, ObjectSearchScope SearchScope, AECElement Element)
    {
      if (!clipping)
      {
        return;
      }
      SolidCollList PllSolAboveConstrLayerList     = null;
      SolidCollList PllSolAboveConstrLayerOpenList = null;
      SolidCollList PllSolAboveRaftersList         = null;
      SolidCollList PllSolBelowIntCladdingList     = null;
      SolidCollList PllSolAboveIntCladdingList     = null;
      SolidCollList PllSolAboveIntCladdingAllList  = null;
      SolidCollList PllSolBelowIntCladdingAllList  = null;
      // The roof lookup and the roof solids both always use document scope, whatever scope the
      // caller gives.
      BaseObjectCollList PllBRoofList = Environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoof), true);

      // With no roofs, all seven roof-solid lists stay null and are passed on as null to the clip
      // calls below.
      if (PllBRoofList.Count > 0)
      {
        // The seven requests differ in solid type and three boolean flags. For example, this line
        // and the next both ask for AboveConstructionLayer and differ only in the first flag, true
        // here and false in the Open variant.
        PllSolAboveConstrLayerList     = GetRoofSolid(Environment, ObjectSearchScope.Document, Elements.Roof.eRoofSolidTyp.AboveConstructionLayer, true, false, false);
        PllSolAboveConstrLayerOpenList = GetRoofSolid(Environment, ObjectSearchScope.Document, Elements.Roof.eRoofSolidTyp.AboveConstructionLayer, false, false, false);
        PllSolAboveRaftersList         = GetRoofSolid(Environment, ObjectSearchScope.Document, Elements.Roof.eRoofSolidTyp.AboveRaftersCladding, true, false, false);
        PllSolBelowIntCladdingList     = GetRoofSolid(Environment, ObjectSearchScope.Document, Elements.Roof.eRoofSolidTyp.BelowTopSideOfIntenalCladdingLayer, false, true, false);
        PllSolAboveIntCladdingList     = GetRoofSolid(Environment, ObjectSearchScope.Document, Elements.Roof.eRoofSolidTyp.AboveInternalCladding, true, true, false);
        PllSolAboveIntCladdingAllList  = GetRoofSolid(Environment, ObjectSearchScope.Document, Elements.Roof.eRoofSolidTyp.AboveInternalCladding, true, true, true);
        PllSolBelowIntCladdingAllList  = GetRoofSolid(Environment, ObjectSearchScope.Document, Elements.Roof.eRoofSolidTyp.BelowTopSideOfIntenalCladdingLayer, true, true, true);
      }

      BaseObjectCollList PllBChimneyList = Environment.GetObjects(SearchScope, null, typeof(BaseChimney));
      BaseObjectCollList PllSupportList  = Environment.GetObjects(SearchScope, null, typeof(BaseSupport));
      BaseObjectCollList PllCeilingList  = Environment.GetObjects(SearchScope, null, typeof(BaseCeiling));
      BaseObjectCollList PllBFloorList   = Environment.GetObjects(SearchScope, null, typeof(BaseFloor));
      BaseObjectCollList PllBearerList   = Environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseBearer));
      BaseObjectCollList PllBearerWallList = new BaseObjectCollList();

      // The foreach casts every bearer to BaseWall, so any BaseBearer that is not a BaseWall
      // throws InvalidCastException here. The new list holds the same objects, not copies made by
      // this loop.
      foreach (BaseWall Wall in PllBearerList)
      {
        PllBearerWallList.Add(Wall);
      }

      BaseObjectCollList PllERoomsList   = Environment.GetObjects(ObjectSearchScope.Document, null, typeof(BRoom));
      BaseObjectCollList PllRoofWindList = Environment.GetObjects(ObjectSearchScope.Document, null, typeof(BaseRoofWindow));

      // Ceilings and floors are clipped before ClipRooms, which receives the ceiling list after
      // clipping and the bearer-wall list.
      ClipCeilingsAgainstBearersAndChimneys(Environment, PllObjToCutList, PllCeilingList, PllBChimneyList, PllSolAboveConstrLayerList);
      ClipFloors(Environment, PllBearerWallList, PllBFloorList, PllBChimneyList, PllSupportList, PllSolAboveConstrLayerList);
      ClipRoofs(Environment, PllBRoofList, false);
      RebuildWalls(PllObjToCutList, PllCeilingList, PllSolAboveConstrLayerList, PllSolBelowIntCladdingList, PllSolAboveConstrLayerOpenList, PllSolAboveRaftersList);
      ClipRooms(Environment, PllERoomsList, PllBearerWallList, PllCeilingList, PllBChimneyList, PllSolAboveIntCladdingAllList);

      BaseObjectCollList PllERoomCladdingsList = new BaseObjectCollList();

      // For each room in the document, a room clipped by the roof gets a cladding if it has none,
      // and that cladding is collected. A room not clipped by the roof loses any cladding it had.
      foreach (BRoom ERoom in PllERoomsList)
      {
        if (ERoom.IsClippedByRoof())
        {
          if (ERoom.Cladding == null)
          {
            ERoom.CreateCladding();
          }
          PllERoomCladdingsList.Add(ERoom.Cladding);
        }
        else if (ERoom.Cladding != null)
        {
          ERoom.RemoveCladding();
        }
      }
      // Only the claddings collected above are clipped here; the full room list is passed
      // alongside for reference.
      ClipInternalCladdings(Environment, PllERoomCladdingsList, PllCeilingList, PllRoofWindList, PllERoomsList, PllBChimneyList, PllSolAboveIntCladdingList, PllSolBelowIntCladdingAllList);
    }

    #endregion

    #region Text variables

    /// <summary>
    /// Adds eighteen variables to the global text-variable list. Each pairs a string-table entry as
    /// its key with a resource string found through a second string-table entry. If the global list
    /// is null, nothing is registered.
    /// </summary>
    private static void RegisterTextVariables()
    {
      TextVariableList Variables = DrawUtil.GlobalTextVariables;

      if (Variables == null)
      {
        return;
      }
      Variables.Add(new DataVariable(StringTable.Get(2138), ResourceHelper.GetString(StringTable.Get(2177))));
      Variables.Add(new DataVariable(StringTable.Get(2230), ResourceHelper.GetString(StringTable.Get(2267))));
      Variables.Add(new DataVariable(StringTable.Get(2318), ResourceHelper.GetString(StringTable.Get(2361))));
      Variables.Add(new DataVariable(StringTable.Get(2418), ResourceHelper.GetString(StringTable.Get(2461))));
      Variables.Add(new DataVariable(StringTable.Get(2518), ResourceHelper.GetString(StringTable.Get(2555))));
      Variables.Add(new DataVariable(StringTable.Get(2606), ResourceHelper.GetString(StringTable.Get(2649))));
      Variables.Add(new DataVariable(StringTable.Get(2706), ResourceHelper.GetString(StringTable.Get(2751))));
      Variables.Add(new DataVariable(StringTable.Get(2810), ResourceHelper.GetString(StringTable.Get(2853))));
      Variables.Add(new DataVariable(StringTable.Get(2910), ResourceHelper.GetString(StringTable.Get(2959))));
      Variables.Add(new DataVariable(StringTable.Get(3022), ResourceHelper.GetString(StringTable.Get(3071))));
      Variables.Add(new DataVariable(StringTable.Get(3134), ResourceHelper.GetString(StringTable.Get(3177))));
      Variables.Add(new DataVariable(StringTable.Get(3234), ResourceHelper.GetString(StringTable.Get(3283))));
      Variables.Add(new DataVariable(StringTable.Get(3346), ResourceHelper.GetString(StringTable.Get(3387))));
      Variables.Add(new DataVariable(StringTable.Get(3442), ResourceHelper.GetString(StringTable.Get(3481))));
      Variables.Add(new DataVariable(StringTable.Get(3534), ResourceHelper.GetString(StringTable.Get(3579))));
      Variables.Add(new DataVariable(StringTable.Get(3638), ResourceHelper.GetString(StringTable.Get(3683))));
      Variables.Add(new DataVariable(StringTable.Get(3742), ResourceHelper.GetString(StringTable.Get(3781))));
      Variables.Add(new DataVariable(StringTable.Get(3834), ResourceHelper.GetString(StringTable.Get(3879))));
    }

    #endregion

    #region Document events

    private sealed partial class DocumentEventListener
    {
      /// <summary>
      /// The three indices start at -1 in the constructor; the properties below read and write them
      /// without any range check.
      /// </summary>
      private int m_first_index;
      private int m_second_index;
      private int m_third_index;

      /// <summary>
      /// Each construction adds another subscription to these static events with +=, so creating a
      /// second listener makes every handler run twice per event.
      /// </summary>
      internal DocumentEventListener()
      {
        m_first_index  = -1;
        m_second_index = -1;
        m_third_index  = -1;
        Brivelin.CyCore.Application.DocManager.DocumentCreated      += new DocumentEventHandler(OnDocumentCreated);
        Brivelin.CyCore.Application.DocManager.DocumentLoading      += new DocumentCancelEventHandler(OnDocumentLoading);
        Brivelin.CyCore.Application.DocManager.DocumentDeserialized += new DocumentEventHandler(OnDocumentLoaded);
        Brivelin.CyCore.Application.DocManager.ViewCreated          += new ViewEventHandler(OnViewCreated);
        Document.RemovingObjects  += new Document.RemoveObjectsEventHandler(OnBeforeRemoveObjects);
        Document.RemovedObjects   += new Document.RemoveObjectsEventHandler(OnAfterRemoveObjects);
        Document.InsertingObjects += new Document.InsertObjectsEventHandler(OnBeforeInsertObjects);
        Document.InsertedObjects  += new Document.InsertObjectsEventHandler(OnAfterInsertObjects);
        ChunkEditDialog.AddingChunkDataPages += new EventHandler(OnChunkEditDialogCreated);
      }

      public int FirstIndex
      {
        get { return m_first_index; }
        set { m_first_index = value; }
      }

      public int SecondIndex
      {
        get { return m_second_index; }
        set { m_second_index = value; }
      }

      public int ThirdIndex
      {
        get { return m_third_index; }
        set { m_third_index = value; }
      }

      /// <summary>
      /// The three project address data objects are filled from their defaults and attached to the
      /// document. An internal AEC foil is then created on its own working plane. The environment,
      /// building, first story and terrain are inserted into that foil with UndoMode.None, so none
      /// of this setup can be undone. The building is linked to the environment, and the story to
      /// the building, only after both are inserted.
      /// </summary>
      private static void OnDocumentCreated(DocumentEventArgs args)
      {
        ProjectSiteAdressData SiteAdressData = new ProjectSiteAdressData();
        SiteAdressData.ReadDefaults(new CyDialogDefaultsEventArgs(SiteAdressData, false));
        ((CyDialogObject)args.Document).DataObjects.Add(SiteAdressData);

        ProjectPlannerAdressData PlannerAdressData = new ProjectPlannerAdressData();
        PlannerAdressData.ReadDefaults(new CyDialogDefaultsEventArgs(PlannerAdressData, false));
        ((CyDialogObject)args.Document).DataObjects.Add(PlannerAdressData);

        ProjectOwnerAdressData OwnerAdressData = new ProjectOwnerAdressData();
        OwnerAdressData.ReadDefaults(new CyDialogDefaultsEventArgs(OwnerAdressData, false));
        ((CyDialogObject)args.Document).DataObjects.Add(OwnerAdressData);

        WorkingPlane Plane = new WorkingPlane(AECModelNode.InternalAECFoilName);
        BFoil Foil = new BFoil(args.Document, AECModelNode.InternalAECFoilName, Plane, false);
        args.Document.AddFoil(Foil, true);

        BEnvironment Environment = new BEnvironment(args.Document);
        args.Document.Insert(Environment, Foil, Document.UndoMode.None);

        BBuilding Building = new BBuilding(args.Document, Environment);
        args.Document.Insert(Building, Foil, Document.UndoMode.None);

        StoryProperties StoryProps = new StoryProperties(true);

        // If reading the defaults with the false flag fails, the defaults are read again through
        // the single-argument args; the result of that second read is not checked.
        if (!StoryProps.ReadDefaults(new CyDialogDefaultsEventArgs(StoryProps, false)))
        {
          StoryProps.ReadDefaults(new CyDialogDefaultsEventArgs(StoryProps));
        }
        // The first story's name is taken from a resource string, overriding any name that came
        // from the defaults.
        StoryProps.ObjectName = ResourceHelper.GetString(StringTable.Get(14605));

        // The story is placed at the building's base level.
        BStory Story = new BStory(args.Document, Building, StoryProps, Building.Props.BaseLevel, true);
        args.Document.Insert(Story, Foil, Document.UndoMode.None);
        Environment.AddBuilding(Building);
        Building.AddStory(Story);

        BTerrain Terrain = new BTerrain(args.Document, Environment);
        args.Document.Insert(Terrain, Foil, Document.UndoMode.None);
        Environment.Terrain = Terrain;

        BaseTerrainProperties TerrainProps = new BaseTerrainProperties();
        Terrain.TerrainObject = new BaseTerrain(args.Document, TerrainProps);
        // The terrain object itself goes into the document's FoilShell cast to BFoil, not into the
        // internal AEC foil that holds the other objects.
        args.Document.Insert(Terrain.TerrainObject, (BFoil)args.Document.FoilShell, Document.UndoMode.None);
      }

      /// <summary>
      /// The manager's static document cache is emptied before every load. The handler never sets
      /// the cancel state on args, so loading always proceeds as far as this code is concerned.
      /// </summary>
      private static void OnDocumentLoading(DocumentCancelEventArgs args)
      {
        AECManager.m_document_cache.Clear();
      }
    }

    #endregion
  }
}
