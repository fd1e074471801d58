using System;
using System.Runtime.Serialization;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.MeltaBex;
using Brivelin.CyAEC.Collections ;
using Brivelin.CyAEC.Elements.Terrain;


namespace Brivelin.CyAEC.Model
{
  /// <summary>
  /// Brivelin.CyAEC.Model.BTerrain : Represents the root of the AEC terrain in an AEC model node network
  /// </summary>
  [Serializable()]
  public class BTerrain : AECModelNode
  {
    #region static properties
 
		
    private EstateList estates;
    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.Estates : Accesses the list which contains the estates defined by this terrain
    /// </summary>
    public EstateList Estates
    {
      get { return this.estates; }
    }
	

    // for serialization
    private GuidCollList estateGuids;

    private BaseTerrain terrainObject;
    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.TerrainObject : Accesses the terrain object
    /// </summary>
    public BaseTerrain TerrainObject
    {
      get { return this.terrainObject; }
      set { this.terrainObject = value; }
    }

    // for serialization
    private Guid terrainObjectGuid;

    private BaseTerrainElementList terrainElements;
    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.TerrainElements : Accesses the terrain elements list
    /// </summary>
    public BaseTerrainElementList TerrainElements
    {
      get { return this.terrainElements; }
    }

    // for serialization
    private GuidCollList terrainElementGuids;

    private BaseTerrainShaperList terrainShaper;
    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.TerrainShaper : Accesses the terrain shaper list
    /// </summary>
    public BaseTerrainShaperList TerrainShaper
    {
      get { return this.terrainShaper; }
    }

    // for serialization
    private GuidCollList terrainShaperGuids;

    private BaseTerrainAreaList terrainAreas;
    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.TerrainAreas : Accesses defined terrain areaslist
    /// </summary>
    public BaseTerrainAreaList TerrainAreas
    {
      get { return this.terrainAreas; }
    }

    // for serialization
    private GuidCollList terrainAreaGuids;


    #endregion

    #region constructors

    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.BTerrain : Constructor
    /// </summary>
    public BTerrain(Brivelin.CyCore.Document doc, IAECModelNode parentNode) : base(doc, parentNode)
    {
      // add specialized properties
      int index = this.Properties.Add( new TerrainProperties());

      this.estates = new EstateList();

      this.terrainElements = new BaseTerrainElementList();

      this.terrainShaper = new BaseTerrainShaperList();

      this.terrainAreas = new BaseTerrainAreaList();
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.BTerrain : Copy constructor
    /// </summary>
    /// <param name="source"></param>
    public BTerrain(BTerrain source) : base(source)
    {
      this.estates = source.estates.Copy();

      // The element list is copied before the terrain object is cloned, because the existing
      // comment ties the terrain object to the element list.
      this.terrainElements = source.terrainElements.Copy(); // we need to clone the list before we set the terrain object

      this.terrainShaper = source.terrainShaper.Copy();

      // The terrain object is cloned, not shared, so that undo copies do not change the live
      // terrain; a null source terrain object throws here.
      this.terrainObject = (BaseTerrain) source.terrainObject.Clone();

      this.terrainAreas = source.terrainAreas.Copy();
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.BTerrain : Serialization constructor
    /// </summary>
    protected BTerrain(SerializationInfo info, StreamingContext context) : base(info, context)
    {
      // Each link is stored as a list of object guids rather than as the objects themselves,
      // because the referenced objects are restored on their own and only resolved later in
      // OnReconstructReferences.
      this.estateGuids = (GuidCollList) info.GetValue(A.PP.L(30989), typeof(GuidCollList));

      this.terrainObjectGuid = (Guid) info.GetValue(A.PP.L(31012), typeof(Guid));

      this.terrainElementGuids = (GuidCollList) info.GetValue(A.PP.L(31047), typeof(GuidCollList));

      this.terrainShaperGuids = (GuidCollList) info.GetValue(A.PP.L(31086), typeof(GuidCollList));

      // The area list is optional in older files, so it stays null unless the file version check
      // below passes and the value is present.
      this.terrainAreaGuids = null;

      // Any failure while reading the optional area guids is swallowed, so a file without them
      // loads with no areas instead of failing.
      try {
        if (DocumentLoader.CheckFileVersion(context, 0, 6))
          this.terrainAreaGuids = (GuidCollList) info.GetValue(A.PP.L(31123), typeof(GuidCollList));
      } catch { }            
    }


    #endregion

    /// <summary>
    /// The terrain root is never moved, rotated, mirrored or transformed; IsMutableBy returning
    /// false tells callers not to try.
    /// </summary>
    public override void Move(Vector3 translation, bool createUndoEntry)
    {
      // nothing happens here
    }

    public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
    {
      // nothing happens here
    }

    public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
    {
      // nothing happens here
    }

    public override void Mirror(Plane plane, bool createUndoEntry)
    {
      // nothing happens here
    }

    public override void Transform(Matrix4 matrix, bool createUndoEntry)
    {
      // nothing happens here
    }

    public override bool IsMutableBy(Modifications modification)
    {
      // nothing can modify the terrain root
      return false;
    }

    public override object CloneUndo()
    {
      // An undo copy keeps the same object guid, unlike Clone, so that restoring it replaces the
      // original node.
      return new BTerrain(this);
    }

    public override double Level
    {
      // The root always reports level zero; the real top of the terrain is given by TopLevel.
      get { return 0.0; }
    }

    #region element properties

    public enum TerrainOp
    {
      /// <summary>
      /// Add(Brivelin.CyAEC.Model.BTerrain.TerrainOp) : Adds the new element without deleting already defined elements
      /// </summary>
      Add, 
      /// <summary>
      /// Replace(Brivelin.CyAEC.Model.BTerrain.TerrainOp) : Replaces all already defined terrain elements by the new one
      /// </summary>
      Replace,
      /// <summary>
      /// Insert(Brivelin.CyAEC.Model.BTerrain.TerrainOp) : Inserts the new plane element, existing one are only deleted within the area covered by the new terrain element
      /// </summary>
      Insert,
    }


    #endregion

    #region serialization interface

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);

      // serialize estates references
      if (this.estateGuids == null)
        this.estateGuids = new GuidCollList();
      // The guid lists are rebuilt from the live lists on every save, so earlier loaded guids
      // never leak into the file.
      this.estateGuids.Clear();
      foreach (BEstate estate in this.estates)
        this.estateGuids.Add(estate.ObjectGuid);
      info.AddValue(A.PP.L(30989), this.estateGuids);

      // serialize terrain object reference
      this.terrainObjectGuid = this.terrainObject.ObjectGuid;
      info.AddValue(A.PP.L(31012), this.terrainObjectGuid);

      // serialize terrain element references
      if (this.terrainElementGuids == null)
        this.terrainElementGuids = new GuidCollList();
      this.terrainElementGuids.Clear();
      foreach (BaseTerrainElement element in this.terrainElements)
        this.terrainElementGuids.Add(element.ObjectGuid);
      info.AddValue(A.PP.L(31047), this.terrainElementGuids);

      // serialize terrain shaper references
      if (this.terrainShaperGuids == null)
        this.terrainShaperGuids = new GuidCollList();
      this.terrainShaperGuids.Clear();
      foreach (BaseTerrainShaper shaper in this.terrainShaper)
        this.terrainShaperGuids.Add(shaper.ObjectGuid);

      info.AddValue(A.PP.L(31086), this.terrainShaperGuids);

      // serialize terrain area references
      if (this.terrainAreaGuids == null)
        this.terrainAreaGuids = new GuidCollList();
      this.terrainAreaGuids.Clear();
      foreach (BaseTerrainArea area in this.terrainAreas)
        this.terrainAreaGuids.Add(area.ObjectGuid);
      info.AddValue(A.PP.L(31123), this.terrainAreaGuids);

    }

    public override object Clone()
    {
      BTerrain terrain = new BTerrain(this);
      // A clone gets a fresh guid so that it can live in the same document as its source without
      // the two being confused by guid lookups.
      terrain.objectGuid = Guid.NewGuid();
      return terrain;
    }
    
    public override void OnReconstructReferences()
    {
      base.OnReconstructReferences();

      // References are resolved against the document by guid; guids whose object is missing or of
      // another type are skipped, and duplicates are added only once.
      if (this.estates == null)
        this.estates = new EstateList();
      // The estate, element and shaper guid lists are read unconditionally when loading, so a
      // missing entry makes this throw.
      IGuidEnumerator guidEnumer = this.estateGuids.GetEnumerator();
      try {
        while (guidEnumer.MoveNext()) {
          Guid guid = guidEnumer.Current;
          BaseObject obj = Document.FindBaseObjectByGuid(guid) as BaseObject;
          if (obj is BEstate) {
            BEstate estate = obj as BEstate;
            if (!this.estates.Contains(estate))
              this.estates.Add(estate);
          }
        }
      } finally { if (guidEnumer is IDisposable) ((IDisposable) guidEnumer).Dispose(); }

      // When the guid is not found, the terrain object becomes null; ValidateLoadedTerrain then
      // creates a new one.
      this.terrainObject = Document.FindBaseObjectByGuid(this.terrainObjectGuid) as BaseTerrain;

      if (this.terrainElements == null)
        this.terrainElements = new BaseTerrainElementList();
      guidEnumer = this.terrainElementGuids.GetEnumerator();
      try {
        while (guidEnumer.MoveNext()) {
          Guid guid = guidEnumer.Current;
          BaseObject obj = Document.FindBaseObjectByGuid(guid) as BaseObject;
          if (obj is BaseTerrainElement) {
            BaseTerrainElement element = obj as BaseTerrainElement;
            if (!this.terrainElements.Contains(element))
              this.terrainElements.Add(element);
          }
        }
      } finally { if (guidEnumer is IDisposable) ((IDisposable) guidEnumer).Dispose(); }

      if (this.terrainShaper == null)
        this.terrainShaper = new BaseTerrainShaperList();
      guidEnumer = this.terrainShaperGuids.GetEnumerator();
      try {
        while (guidEnumer.MoveNext()) {
          Guid guid = guidEnumer.Current;
          BaseObject obj = Document.FindBaseObjectByGuid(guid) as BaseObject;
          if (obj is BaseTerrainShaper) {
            BaseTerrainShaper shaper = obj as BaseTerrainShaper;
            if (!this.terrainShaper.Contains(shaper))
              this.terrainShaper.Add(shaper);
          }
        }
      } finally { if (guidEnumer is IDisposable) ((IDisposable) guidEnumer).Dispose(); }

      if (this.terrainAreas == null)
        this.terrainAreas = new BaseTerrainAreaList();
      // Files without area guids end up with an empty guid list, so the next save writes an empty
      // list instead of failing.
      if (this.terrainAreaGuids == null)
        this.terrainAreaGuids = new GuidCollList();
      else {
        guidEnumer = this.terrainAreaGuids.GetEnumerator();
        try {
          while (guidEnumer.MoveNext()) {
            Guid guid = guidEnumer.Current;
            BaseObject obj = Document.FindBaseObjectByGuid(guid) as BaseObject;
            if ((obj is BaseTerrainArea) && (!this.terrainAreas.Contains((BaseTerrainArea) obj)))
              this.terrainAreas.Add((BaseTerrainArea) obj);
          }
        } finally { if (guidEnumer is IDisposable) ((IDisposable) guidEnumer).Dispose(); }
      }
    }

    #endregion

 
    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.Insert2DRep : Insert the 2D representation for the node
    /// </summary>
    /// <param name="viewMan"></param>
    public override void Insert2DRep(ViewMan2D viewMan)
    {
      // No 2d representation yet!
    }
    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.Insert3DRep : Insert the 3D representation for the node
    /// </summary>
    /// <param name="viewMan"></param>
    public override void Insert3DRep(ViewMan3D viewMan)
    {
      // No 3d representation yet!
   }

    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.ValidateLoadedTerrain : Validates the terrain after model load
    /// </summary>
    public void ValidateLoadedTerrain()
    {
      // estates must be contained in terrain foil
      BEnvironment env = AECManager.GetEnvironment(this.Document);
      if (env == null || env.Terrain == null)
        return;

      // A missing terrain object is created and inserted without an undo entry, so that loading
      // does not leave an undoable step behind.
      if (env.Terrain.TerrainObject == null) {
        BaseTerrainProperties terrainProps = new BaseTerrainProperties();
        env.Terrain.TerrainObject = new BaseTerrain(this.objectDocument, terrainProps);
        this.objectDocument.Insert(env.Terrain.TerrainObject, this.objectDocument.FoilShell, Document.UndoMode.None);
      }

      BFoil terrainFoil = env.Terrain.TerrainObject.Foil;
      // Every estate is moved onto the foil of the terrain object. When that foil is null, estates
      // are only taken off their old foil and end up on none.
      foreach (BEstate estate in this.Estates) {
        if (estate.Foil != terrainFoil) {
          if (estate.Foil != null)
            estate.Foil.RemoveBaseObject(estate);
          if (terrainFoil != null)
            terrainFoil.AddBaseObject(estate);
        }
      }

    }

    /// <summary>
    /// Accesses the terrain related properties.
    /// </summary>
    public TerrainProperties Props
    {
      get { return (TerrainProperties) this.Properties.GetTypedObject(typeof(TerrainProperties)); }
    }

    #region properties

    /// <summary>
    /// Brivelin.CyAEC.Model.BTerrain.TopLevel : Accesses the level at the terrains top side
    /// </summary>
    public double TopLevel
    {
      get
      {
        // Top level is the z of the working plane point plus the base height from the terrain
        // properties. For example, a plane at z 2.0 with base height 0.5 gives 2.5; with no
        // document or foil shell it is 0.0.
        if ((Document != null) && (Document.FoilShell != null))
          return Document.FoilShell.WorkingPlane.PlanePoint.z + Props.BaseHeight;
        return 0.0;
      }
    }

    #endregion
  }
}
